Option Strict On
Option Explicit On 

Imports System
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' Property-grid editor behind ReSize.About: it opens the about dialog and leaves the property
''' value as it was.
''' </summary>
Public Class ReSizeAboutUITypeEditor
    Inherits UITypeEditor

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' A modal edit style, giving the ellipsis button, is offered only when an instance is
    ''' being edited; otherwise the base style applies.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        ' return the edit style
        If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
            Return UITypeEditorEditStyle.Modal
        End If
        Return MyBase.GetEditStyle(context)
    End Function 'GetEditStyle

    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object


        Dim theAboutBox As frmAbout
        theAboutBox = New frmAbout()
        theAboutBox.ShowDialog()
        theAboutBox.Dispose()
        ' The base implementation returns the value it was given, so editing never changes
        ' About.
        Return MyBase.EditValue(context, provider, value)
    End Function
End Class
