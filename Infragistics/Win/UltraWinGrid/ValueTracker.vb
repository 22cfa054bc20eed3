''' <summary>
''' Holds a current value and an original value, both Nothing after construction or Reset.
''' Callers can copy the original back into the current value or make the current value the new
''' original.
''' </summary>
Friend Class ValueTracker
#Region "Member Variables"

	Private currentData As Object
	Private originalData As Object

#End Region ' Member Variables

#Region "Constructor/destructor"

	Friend Sub New()
		Me.Reset()
	End Sub

	Protected Sub ResetCore()
		Me.Reset()
	End Sub


#End Region ' Constructor/destructor

#Region "Methods"

	Friend Sub Reset()
		Me.currentData = Nothing
		Me.originalData = Nothing
	End Sub

	Friend Property Current() As Object
		Get
			Return Me.currentData
		End Get
		Set(ByVal Value As Object)
               ' The new array is replaced by Value on the next line, so after the set Current
               ' equals Value, including Nothing.
               If (Me.currentData Is Nothing) Then
                   Me.currentData = New Object(0) {}
               End If

               Me.currentData = Value
           End Set
	End Property

       Friend Property Original() As Object
           Get
               Return Me.originalData
           End Get
           Set(ByVal Value As Object)
               If (Me.originalData Is Nothing) Then
                   Me.originalData = New Object(0) {}
               End If

               Me.originalData = Value
           End Set
       End Property

       ''' <summary>
       ''' Current is set before Original, and each goes through its property setter.
       ''' </summary>
       Friend Sub SetValues(ByVal current As Object, ByVal original As Object)
           Me.Current = current
           Me.Original = original
       End Sub

       ''' <summary>
       ''' Copies Original into Current; if Original is Nothing, Current becomes Nothing.
       ''' </summary>
       Friend Sub RestoreOriginal()
           Dim val As Object = Me.Original
           Me.Current = val
       End Sub

       ''' <summary>
       ''' Only a current value that is not Nothing replaces the original. For example, current 5
       ''' and original 3 become both 5, while current Nothing leaves original 3.
       ''' </summary>
       Friend Sub SaveCurrentAsOriginal()
           If Me.currentData IsNot Nothing Then
               Me.Original = Me.currentData
           End If
       End Sub
#End Region ' Methods

End Class
