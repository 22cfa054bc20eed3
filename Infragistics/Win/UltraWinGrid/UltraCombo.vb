Imports System.ComponentModel
Imports System.Security.Permissions
Imports Infragistics.Shared
Imports Infragistics.Win

''' <summary>
''' The UltraCombo control is similar to the .NET ComboBox control except that the drop down list 
''' contains rows of data and the drop down can be enlarged to display additional columns.
''' </summary>
<ValueList.ValueListBindable(False), _
GridLicense("UltraCombo"), _
DefaultProperty("DisplayLayout"), _
Designer("Infragistics.Win.UltraWinGrid.Design.UltraGridDesigner, Infragistics.Win.UltraWinGrid.v2.Design, Version=2.0.5000.26, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb"), _
DefaultEvent("InitializeLayout"), _
LicenseProvider(GetType(UltraLicenseProvider)), _
ToolboxBitmap(GetType(UltraCombo))> _
Public Class UltraCombo
	Inherits UltraDropDownBase
	Implements Infragistics.Shared.IUltraLicensedComponent, IValueListOwner

	''' <summary>
	''' License object reported through IUltraLicensedComponent.License. Dispose releases it and
	''' sets it to Nothing, so a second disposing call skips it.
	''' </summary>
	Private license As UltraLicense
	''' <summary>
	''' Key-to-action table used on the keyboard path: IsInputKey and PerformComboAction with
	''' useKeyMappings True. It is built on first read of KeyActionMappings, and is separate
	''' from _allActionsMappings, which programmatic PerformAction calls use.
	''' </summary>
	Private _keyActionMappings As ComboKeyActionMappings

#Region "Event Multicaster"

	''' <summary>
	''' Created on first read of EventManager. It holds the enabled and in-progress state for
	''' each ComboEventIds value. RaiseComboEvent, the mouse element overrides,
	''' InInitializeLayout and IsEventInProgress all read or change this one instance.
	''' </summary>
	Private _eventManager As ComboEventManager

	''' <summary>
	''' This gets called when an event is about to be fired 
	''' </summary>
	''' <param name="id">Identifies the event being fired.</param>
	''' <param name="args">Contains the args to pass to the event.</param>
	Friend Sub RaiseComboEvent(ByVal id As ComboEventIds, ByVal args As EventArgs)
		' see if this event is enabled
		If Not Me.EventManager.IsEventEnabled(id) Then Return

		' An id that names no ComboEventIds member returns here, before BeginEvent, so no
		' in-progress mark is ever left for an event that nothing below could dispatch.
		If Not System.Enum.IsDefined(GetType(ComboEventIds), id) Then Return

		' Mark the event as in progress so it is not invoked recursively
		Me.EventManager.BeginEvent(id)

		' EndEvent sits in Finally so the in-progress mark is cleared even when a handler
		' throws. Otherwise InProgress, and so InInitializeLayout, would keep returning True
		' for that id.
		Try
			' Each id goes to its On* method, which fetches the delegate list from Events and
			' invokes it. TryCast gives Nothing when args is not of the type that event uses,
			' so callers must pass matching args. Ids such as MouseEnterElement have no case
			' here; they would pass through BeginEvent and EndEvent with nothing dispatched.
			Select Case id
				Case ComboEventIds.AfterDropDown
					OnAfterDropDown(args)

				Case ComboEventIds.AfterCloseUp
					OnAfterCloseUp(args)

				Case ComboEventIds.BeforeDropDown
					OnBeforeDropDown(TryCast(args, System.ComponentModel.CancelEventArgs))

				Case ComboEventIds.InitializeLayout
					Me.OnInitializeLayout(TryCast(args, InitializeLayoutEventArgs))

				Case ComboEventIds.InitializeRow
					OnInitializeRow(TryCast(args, InitializeRowEventArgs))

				Case ComboEventIds.RowSelected
					OnRowSelected(TryCast(args, RowSelectedEventArgs))

				Case ComboEventIds.ValueChanged
					OnValueChanged(args)

			End Select
		Finally
			Me.EventManager.EndEvent(id)
		End Try

	End Sub 'RaiseComboEvent


	''' <summary>
	''' This method is called from the base and is used to generically 
	''' fire the AfterCloseUp.
	''' </summary>
	Protected Overrides Sub FireAfterCloseUp()
		' With no subscriber, no EventArgs is built and no begin/end bookkeeping runs.
		' OnAfterCloseUp looks the handler up again when it is reached through
		' RaiseComboEvent.
		Dim handler As EventHandler = CType(Events(EVENT_AFTERCLOSEUP), EventHandler)

		If Not handler Is Nothing Then
			Me.RaiseComboEvent(ComboEventIds.AfterCloseUp, New EventArgs())
		End If
	End Sub

	''' <summary>
	''' This method is called from the base and is used to generically fire the AfterDropDown event.
	''' </summary>
	Protected Overrides Sub FireAfterDropDown()
		' Same pattern as FireAfterCloseUp: the event is raised only when a handler is
		' attached.
		Dim handler As EventHandler = CType(Events(EVENT_AFTERDROPDOWN), EventHandler)

		If Not handler Is Nothing Then
			Me.RaiseComboEvent(ComboEventIds.AfterDropDown, New EventArgs())
		End If
	End Sub


	''' <summary>
	''' Returns true if the event was cancelled
	''' </summary>
	''' <returns></returns>
	Protected Overrides Function FireBeforeDropDown() As Boolean
		' The result is whatever Cancel the handlers leave on the args. If the event is
		' disabled, RaiseComboEvent returns at once and Cancel stays False, so the drop-down
		' still opens.
		Dim handler As System.ComponentModel.CancelEventHandler = CType(Events(EVENT_BEFOREDROPDOWN), System.ComponentModel.CancelEventHandler)

		If Not handler Is Nothing Then
			Dim CancelArgs As New System.ComponentModel.CancelEventArgs
			Me.RaiseComboEvent(ComboEventIds.BeforeDropDown, CancelArgs)
			Return CancelArgs.Cancel
		End If

		' With no BeforeDropDown subscriber, nothing can cancel.
		Return False
	End Function

	''' <summary>
	''' This gets called when an Element with ToolTip info has been hovered over.
	''' </summary>
	''' <param name="e"></param>
	Protected Overrides Sub OnMouseEnterElement(ByVal e As UIElementEventArgs)
		' see if this event is enabled
		If Not Me.EventManager.IsEventEnabled(ComboEventIds.MouseEnterElement) Then Return

		' The base call is bracketed by BeginEvent and EndEvent. The Catch path ends the event
		' and rethrows, and the normal path ends it after the Try, so EndEvent runs exactly
		' once either way.
		Me.EventManager.BeginEvent(ComboEventIds.MouseEnterElement)
		Try
			MyBase.OnMouseEnterElement(e)
		Catch
			Me.EventManager.EndEvent(ComboEventIds.MouseEnterElement)
			Throw
		End Try
		Me.EventManager.EndEvent(ComboEventIds.MouseEnterElement)
	End Sub

	''' <summary>
	''' This gets called when the we have left the area where we were hovering.
	''' used so that we can hide the automatic tooltip
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Protected Overrides Sub OnMouseLeaveElement(ByVal e As UIElementEventArgs)
		' see if this event is enabled
		If Not Me.EventManager.IsEventEnabled(ComboEventIds.MouseLeaveElement) Then Return

		' Same bracketing as OnMouseEnterElement, for the MouseLeaveElement id.
		Me.EventManager.BeginEvent(ComboEventIds.MouseLeaveElement)
		Try
			MyBase.OnMouseLeaveElement(e)
		Catch
			Me.EventManager.EndEvent(ComboEventIds.MouseLeaveElement)
			Throw
		End Try
		Me.EventManager.EndEvent(ComboEventIds.MouseLeaveElement)
	End Sub

#End Region

	''' <summary>
	''' Managed parts are released only when disposing is True. Deactivation of the value list
	''' comes first, while the text box and UI element it may reach still exist.
	''' </summary>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then

			' IValueList members are called through a cast everywhere in this class;
			' DeActivate(Me) releases this control as the list's owner.
			DirectCast(Me, IValueList).DeActivate(Me)

			If Not (Me.license Is Nothing) Then
				Me.license.Dispose()
				Me.license = Nothing
			End If

			' Destroy the control used for grid display
			'
			If Not Me.gridDisplayControl Is Nothing Then
				Me.gridDisplayControl.Dispose()
				Me.gridDisplayControl = Nothing
			End If

			' Unhooks the forwarded mouse handlers before the edit window is disposed.
			ReleaseTextBox()

			' The change handler is removed before Reset, so clearing the appearance during
			' disposal does not call back into SubObjectPropChangeHandler.
			If Not Me._appearanceHolder Is Nothing Then
				RemoveHandler Me._appearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
				Me._appearanceHolder.Reset()
				Me._appearanceHolder = Nothing
			End If

		End If

		' The base always runs, whether or not disposing is True, after this class's own
		' cleanup.
		MyBase.Dispose(disposing)
	End Sub

	''' <summary>
	''' Removes exactly the seven handlers that the Textbox getter adds, so both lists must
	''' change together. It does nothing when no edit window exists, which lets Dispose,
	''' DropDownStyle and the Textbox getter call it repeatedly.
	''' </summary>
	Private Sub ReleaseTextBox()

		If Me.comboBox IsNot Nothing Then

			' The cast matches the one used when the handler was added, so the same Click
			' event is unhooked.
			RemoveHandler DirectCast(Me.comboBox, System.Windows.Forms.TextBoxBase).Click, AddressOf Me.OnTextBoxClick
			RemoveHandler Me.comboBox.DoubleClick, AddressOf Me.OnTextBoxDoubleClick
			RemoveHandler Me.comboBox.MouseDown, AddressOf Me.OnTextBoxMouseDown
			RemoveHandler Me.comboBox.MouseMove, AddressOf Me.OnTextBoxMouseMove
			RemoveHandler Me.comboBox.MouseUp, AddressOf Me.OnTextBoxMouseUp
			RemoveHandler Me.comboBox.MouseWheel, AddressOf Me.OnTextBoxMouseWheel
			RemoveHandler Me.comboBox.MouseHover, AddressOf Me.OnTextBoxMouseHover

			' Clearing the field lets the Textbox getter build a fresh edit window on its next
			' access.
			Me.comboBox.Dispose()
			Me.comboBox = Nothing

			' The element may not have been created yet. When it exists, its children are
			' marked dirty so the text area is laid out again without the edit window.
			If Me.comboEditorUIElement IsNot Nothing Then
				Me.comboEditorUIElement.DirtyChildElements(False)
			End If
		End If


	End Sub

#Region "IUltraLicensedComponent Implementation"

	''' <summary>
	''' Returns the license field unchanged; it is Nothing once Dispose has run.
	''' </summary>
	Private ReadOnly Property LicensedComponentLicense() As UltraLicense Implements Infragistics.Shared.IUltraLicensedComponent.License
		Get
			Return Me.license
		End Get
	End Property

#End Region

#Region "GetControlForGridDisplay"

	''' <summary>
	''' Display control handed out for grid cells. It is created on first use, owned by this
	''' combo and disposed in Dispose.
	''' </summary>
	Private gridDisplayControl As ComboDisplayControl

	''' <summary>
	''' Returns the control used to display the combo's value in a grid cell.
	''' </summary>
	Protected Friend Overrides ReadOnly Property ControlForGridDisplay() As System.Windows.Forms.Control
		Get
			' One instance is created and then reused for every later request.
			If Me.gridDisplayControl Is Nothing Then
				Me.gridDisplayControl = New ComboDisplayControl(Me)
			End If
			Return Me.gridDisplayControl
		End Get
	End Property

#End Region

	''' <summary>
	''' Design-time placeholder that always returns Nothing. Its attributes make it show in the
	''' designer with the about-dialog editor, keep it out of serialization and hide it from
	''' code completion.
	''' </summary>
	<LocalizedCategory("LC_Design"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	ParenthesizePropertyName(True), _
	Editor(GetType(Infragistics.Shared.AboutDialogEditor), _
	GetType(System.Drawing.Design.UITypeEditor)), _
	LocalizedDescription("LD_UltraCombo_P_About"), _
	DesignOnly(True), _
	EditorBrowsable(EditorBrowsableState.Never)> _
	Public Overloads ReadOnly Property [About]() As Object
		Get
			Return Nothing
		End Get
	End Property

#Region "Appearance"

	''' <summary>
	''' Holds the control's own appearance. The Appearance getter and setter create it and hook
	''' SubObjectPropChanged. While it is Nothing, HasAppearance is False.
	''' </summary>
	Private _appearanceHolder As AppearanceHolder

	''' <summary>
	''' Default appearance for the control.
	''' </summary>
	<Description("Default appearance for the control."), _
	Category("Appearance"), _
	DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
	Public Overloads Property Appearance() As AppearanceBase
		Get
			' Merely reading Appearance creates the holder and hooks the handler.
			' HasAppearance then depends on the holder actually having an appearance, not on
			' the holder existing.
			If Nothing Is Me._appearanceHolder Then
				Me._appearanceHolder = New AppearanceHolder()
				AddHandler Me._appearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
			End If

			' Getting an appearance from the DisplayLayout resolves the view style.
			' 
			If Not Nothing Is Me.DisplayLayout Then
				' The holder is pointed at the layout's Appearances collection on each read,
				' so it always works against the current DisplayLayout.
				Me._appearanceHolder.Collection = Me.DisplayLayout.Appearances
			End If

			Return Me._appearanceHolder.Appearance
		End Get
		Set(ByVal Value As AppearanceBase)
			' Assigning the appearance the holder already has is a no-op and sends no
			' notification. If the holder has no appearance yet, the assignment goes ahead.
			If (Not Nothing Is Me._appearanceHolder) AndAlso Me._appearanceHolder.HasAppearance AndAlso Value Is Me._appearanceHolder.Appearance Then
				Return
			End If

			If Nothing Is Me._appearanceHolder Then
				Me._appearanceHolder = New AppearanceHolder()
				AddHandler Me._appearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
			End If

			' Getting an appearance from the DisplayLayout resolves the view style.
			' 
			If Not Nothing Is Me.DisplayLayout Then
				Me._appearanceHolder.Collection = Me.DisplayLayout.Appearances
			End If

			' The new appearance is stored before NotifyPropChange, so code reacting to the
			' PropertyIds.Appearance change sees the new value.
			Me._appearanceHolder.Appearance = Value
			Me.NotifyPropChange(PropertyIds.Appearance)
		End Set
	End Property

	''' <summary>
	''' return true if we have appearance
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overloads ReadOnly Property HasAppearance() As Boolean
		Get
			' Short-circuits on a missing holder, so callers can test this before touching
			' _appearanceHolder.
			Return (Not Nothing Is Me._appearanceHolder) AndAlso Me._appearanceHolder.HasAppearance
		End Get
	End Property

	''' <summary>
	''' Returns a flag indicating whether the appearance properties should be persisted.
	''' </summary>		
	<EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
	Protected Friend Function ShouldSerializeAppearance() As Boolean
		' The appearance is persisted only when one has actually been set.
		Return Me.HasAppearance
	End Function

	''' <summary>
	''' Resets the Appearance property to its default value. 
	''' </summary>
	Public Overloads Sub ResetAppearance()
		' No notification is sent when there is nothing to clear.
		If Me.HasAppearance Then
			Me._appearanceHolder.Reset()
			Me.NotifyPropChange(PropertyIds.Appearance)
		End If
	End Sub

#End Region

#Region "BorderStyle"

	''' <summary>
	''' Border style for the control. Its initial value is the enum's zero value, and
	''' ShouldSerializeBorderStyle compares it against UIElementBorderStyle.Default.
	''' </summary>
	Private _borderStyle As UIElementBorderStyle

	''' <summary>
	''' Determines the border style
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_P_BorderStyle"), _
	LocalizedCategoryAttribute("LC_Appearance")> _
	Public Property BorderStyle() As UIElementBorderStyle
		Get
			Return Me._borderStyle
		End Get
		Set(ByVal Value As UIElementBorderStyle)
			' Validation runs before the equality test, so an integer cast to the enum that
			' names no member always throws, even when it would not change anything.
			If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then
				Throw New InvalidEnumArgumentException(Infragistics.Shared.SR.GetString("LER_Exception_307"), CInt(Value), GetType(UIElementBorderStyle))
			End If

			' Height is recomputed before the elements are dirtied and the change is
			' announced, because IdealHeight adds the UI element's border widths.
			If Value <> Me._borderStyle Then
				Me._borderStyle = Value
				Me.AdjustControlHeight()

				If Me.UIElement IsNot Nothing Then
					Me.UIElement.DirtyChildElements()
				End If

				Me.NotifyPropChange(PropertyIds.BorderStyle)
			End If
		End Set
	End Property

	''' <summary>
	''' Returns true if the BorderStyle property is set to a value other than DEFAULT.
	''' </summary>
	''' <returns>A booolean.</returns>
	Protected Friend Function ShouldSerializeBorderStyle() As Boolean
		' Only a non-Default style is written out by the designer.
		Return UIElementBorderStyle.Default <> Me._borderStyle
	End Function

	''' <summary>
	''' Resets the BorderStyle property to its default value (UIElementBorderStyle.Default). 
	''' </summary>
	Public Sub ResetBorderStyle()
		' Goes through the property setter, so the reset gets the same validation, height
		' adjustment and notification.
		Me.BorderStyle = UIElementBorderStyle.Default
	End Sub

#End Region

	''' <summary>
	''' Context Menu assigned to the control.
	''' </summary>	
	Public Overrides Property ContextMenu() As System.Windows.Forms.ContextMenu
		Get
			' The menu stored on the base control is the one reported.
			Return MyBase.ContextMenu
		End Get

		Set(ByVal value As System.Windows.Forms.ContextMenu)
			' An edit window that already exists gets the menu now. ApplyAppearanceToTextBox
			' copies it to edit windows created later.
			MyBase.ContextMenu = value
			If Not Me.comboBox Is Nothing Then
				Me.comboBox.ContextMenu = value
			End If
		End Set
	End Property


#Region "DropDownStyle"

	''' <summary>
	''' Current drop-down style. Textbox, IsDropDownList, CurrentState and several focus paths
	''' read it directly, and DropDownList means no edit window is ever kept.
	''' </summary>
	Private comboStyle As UltraComboStyle

	''' <summary>Determines whether the end user can edit the list box portion.
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_P_DropDownStyle"), _
	LocalizedCategoryAttribute("LC_Appearance"), _
	DefaultValue(UltraComboStyle.DropDown)> _
	Public Property DropDownStyle() As UltraComboStyle
		Get
			Return Me.comboStyle
		End Get

		Set(ByVal Value As UltraComboStyle)

			' Validation happens only when the value differs, so assigning the current style
			' never throws. An undefined value throws ArgumentException here, unlike the
			' InvalidEnumArgumentException thrown by BorderStyle.
			If Value <> Me.comboStyle Then
				If Not System.Enum.IsDefined(GetType(UltraComboStyle), Value) Then
					Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_270"))
				End If

				Me.comboStyle = Value

				' Switching to DropDownList disposes the edit window at once. Switching away
				' does not create one here; the Textbox getter builds it lazily on next
				' access.
				If Me.comboStyle = UltraComboStyle.DropDownList Then
					Me.ReleaseTextBox()
				End If

				' The UIElement getter creates the element if needed, so this is valid even
				' before the first layout.
				Me.UIElement.DirtyChildElements()
				Me.NotifyPropChange(PropertyIds.DropDownStyle)
			End If
		End Set
	End Property

	''' <summary>
	''' Top-level UI element, created by the UIElement getter. ReleaseTextBox checks it for
	''' Nothing because the element may not exist yet.
	''' </summary>
	Private comboEditorUIElement As UltraComboUIElement
	''' <summary>
	''' Returns the top-level ui element associated with the object
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property UIElement() As UltraComboUIElement
		Get
			' Built on first access and reused after that; Rect and children are maintained by
			' OnResize and the dirty/verify calls.
			If Nothing Is Me.comboEditorUIElement Then
				Me.comboEditorUIElement = New UltraComboUIElement(Me)
			End If
			Return Me.comboEditorUIElement
		End Get
	End Property

	''' <summary>
	''' Overridden. Copies the control's text into the edit portion.
	''' </summary>
	Protected Overrides Sub OnCreateControl()
		' The base runs first so the control exists before its text is copied.
		MyBase.OnCreateControl()

		' The Textbox getter may create the edit window here. It returns Nothing in
		' DropDownList style or design mode, and then nothing is copied.
		If Nothing IsNot Me.Textbox Then
			Me.Textbox.Text = Me.Text
		End If

	End Sub 'OnCreateControl

	''' <summary>
	''' True only while the base OnTextChanged runs. The Text setter checks it so that a
	''' TextChanged handler can still assign Text while an outer setter call has
	''' insideTextSetter set.
	''' </summary>
	Private insideTextChanged As Boolean

	Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)

		' Text is read before and after the base call, so a change made by a TextChanged
		' handler can be detected.
		Dim oldString As String = Me.Text
		Dim newString As String = ""
		Try
			Me.insideTextChanged = True
			MyBase.OnTextChanged(e)
		Finally
			Me.insideTextChanged = False
			newString = Me.Text
		End Try

		' An existing edit window is re-synced unless Text came back unchanged and it is in auto
		' edit. That keeps auto-edit typing from being overwritten by its own text.
		If Not Nothing Is Me.Textbox AndAlso (Not oldString.Equals(newString) OrElse Not Me.Textbox.InAutoEdit) Then
			Me.Textbox.SetText(Me.Text)
		End If

		' At run time a visible edit window shows the text itself, so the element is not
		' dirtied. In design mode, or with no visible edit window, the element draws the text
		' and is dirtied.
		If Not Me.DesignMode AndAlso Nothing IsNot Me.comboBox AndAlso Me.comboBox.Visible Then
			Return
		End If

		Me.UIElement.DirtyChildElements()

	End Sub

	''' <summary>
	''' Reached only through RaiseComboEvent from the Value setter. Overrides must call the base
	''' for ValueChanged handlers to run.
	''' </summary>
	Protected Overridable Sub OnValueChanged(ByVal e As EventArgs)
		Dim handler As EventHandler = CType(Events(EVENT_VALUECHANGED), EventHandler)

		If Not handler Is Nothing Then
			handler.Invoke(Me, e)
		End If
	End Sub

	''' <summary>
	''' Editable text window. Only the Textbox getter creates it and only ReleaseTextBox
	''' disposes it. Members that must not create it as a side effect read this field instead of
	''' the property.
	''' </summary>
	Private comboBox As ComboTextBox

	''' <summary>
	''' Returns a reference to the ComboTextBox, that is the editable edit window
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Textbox() As ComboTextBox
		Get
			' The getter has side effects. In DropDownList style or design mode it disposes
			' any existing edit window and returns Nothing, so every caller must test the
			' result for Nothing.
			If Me.comboStyle = UltraComboStyle.DropDownList OrElse Me.DesignMode Then
				Me.ReleaseTextBox()
				Return Nothing
			End If

			' A new edit window is not a separate tab stop, gets the resolved appearance
			' before it joins Controls, and has its mouse events forwarded to this control in
			' control coordinates.
			If Nothing Is Me.comboBox Then
				Me.comboBox = New ComboTextBox(Me)
				Me.comboBox.TabStop = False

				Me.ApplyAppearanceToTextBox()

				Me.Controls.Add(Me.comboBox)

				AddHandler DirectCast(Me.comboBox, System.Windows.Forms.TextBoxBase).Click, AddressOf Me.OnTextBoxClick
				AddHandler Me.comboBox.DoubleClick, AddressOf Me.OnTextBoxDoubleClick
				AddHandler Me.comboBox.MouseDown, AddressOf Me.OnTextBoxMouseDown
				AddHandler Me.comboBox.MouseMove, AddressOf Me.OnTextBoxMouseMove
				AddHandler Me.comboBox.MouseUp, AddressOf Me.OnTextBoxMouseUp
				AddHandler Me.comboBox.MouseWheel, AddressOf Me.OnTextBoxMouseWheel
				AddHandler Me.comboBox.MouseHover, AddressOf Me.OnTextBoxMouseHover

			End If

			' Every access repositions the window. The children are verified so
			' TextElement.Rect is current, then the rectangle is shrunk by Padding on each
			' side. Example: a text rect of (2,2,100,17) with padding (1,1) places the box at
			' (3,3), size 98 by 15.
			Me.UIElement.VerifyChildElements(False)
			Dim rect As Rectangle = Me.UIElement.TextElement.Rect
			rect.Inflate(-Me.Padding.Width, -Me.Padding.Height)
			Me.comboBox.Location = rect.Location
			Me.comboBox.Size = rect.Size

			Return Me.comboBox
		End Get
	End Property


#End Region

#Region "IValueListOwner Implementation"

	''' <summary>
	''' The owner control is always this combo.
	''' </summary>
	Private ReadOnly Property ValueListOwnerControl() As System.Windows.Forms.Control Implements IValueListOwner.Control
		Get
			Return Me
		End Get
	End Property

	''' <summary>
	''' Goes through the Textbox getter, so in DropDownList style or design mode the value list
	''' gets Nothing and any existing edit window is released.
	''' </summary>
	Private ReadOnly Property ValueListOwnerEditControl() As System.Windows.Forms.Control Implements IValueListOwner.EditControl
		Get
			Return Me.Textbox
		End Get
	End Property

	''' <summary>
	''' Returns this control's ImageList to the value list.
	''' </summary>
	Private ReadOnly Property ValueListOwnerImageList() As System.Windows.Forms.ImageList Implements IValueListOwner.ImageList
		Get
			Return Me.ImageList
		End Get
	End Property

	''' <summary>
	''' Adds nothing to the value list's appearance; appData is left as the list passed it.
	''' </summary>
	Private Sub ResolveValueListAppearance(ByRef appData As Infragistics.Win.AppearanceData, ByVal flags As AppearancePropFlags) Implements IValueListOwner.ResolveValueListAppearance
		' do nothing
	End Sub

	Private ReadOnly Property ValueListOwnerSizeOfImages() As System.Drawing.Size Implements IValueListOwner.SizeOfImages
		Get
			' Image size comes from the display layout, so the value list and the grid layout
			' agree on image size.
			Return Me.DisplayLayout.SizeOfImages
		End Get
	End Property

	''' <summary>
	''' True only for DropDownList style; this is the same test the Textbox getter uses to
	''' refuse an edit window.
	''' </summary>
	Private ReadOnly Property ValueListOwnerIsDropDownList() As Boolean Implements IValueListOwner.IsDropDownList
		Get
			Return Me.comboStyle = UltraComboStyle.DropDownList
		End Get
	End Property

	''' <summary>
	''' In DropDownList style only the combo repaints. Otherwise, if the control holds focus and
	''' a visible edit window exists, focus goes back to it. The field is read so that closing
	''' never creates an edit window.
	''' </summary>
	Private Sub ValueListOwnerOnCloseUp() Implements IValueListOwner.OnCloseUp
		If Me.DropDownStyle = UltraComboStyle.DropDownList Then
			Me.UIElement.Combo.Invalidate()
			Return
		End If

		If Me.Focused AndAlso Nothing IsNot Me.comboBox AndAlso Me.comboBox.Visible Then
			Me.comboBox.Focus()
		End If
	End Sub

	''' <summary>
	''' This owner supplies no ValueLists collection.
	''' </summary>
	Private ReadOnly Property ValueListOwnerValueLists() As ValueListsCollection Implements IValueListOwner.ValueLists
		Get
			Return Nothing
		End Get
	End Property


	''' <summary>
	''' List indexes are used directly as indexes into Rows, so list items and rows share
	''' numbering. A negative index means no selection and clears ActiveRow.
	''' </summary>
	Private Sub ValueListOwnerOnSelectedItemChanged() Implements IValueListOwner.OnSelectedItemChanged
		Dim index As Integer = DirectCast(Me, IValueList).SelectedItemIndex

		If index >= 0 Then
			Me.ActiveRow = Me.Rows(index)
			Return
		End If

		Me.ActiveRow = Nothing

	End Sub

	''' <summary>
	''' No action is taken when a selection change is committed.
	''' </summary>
	Private Sub ValueListOwnerOnSelectionChangeCommitted() Implements IValueListOwner.OnSelectionChangeCommitted
	End Sub

	''' <summary>
	''' No action is taken when the list gets focus.
	''' </summary>
	Private Sub ValueListOwnerOnListGotFocus() Implements IValueListOwner.OnListGotFocus
	End Sub

#End Region

	''' <summary>
	''' The whole update is skipped while the edit window is in auto edit, so typed text is not
	''' replaced. Assigning Text goes through the Text setter, which also looks the text up as a
	''' Value unless a Value assignment is already in progress.
	''' </summary>
	Friend Sub ApplyDisplayText(ByVal newString As String)
		If Nothing Is Me.comboBox OrElse Not Me.comboBox.InAutoEdit Then
			Me.Text = newString
			' The remembered index follows the list selection; ShowDropDown and the Text
			' setter start from it.
			Me.currentItemIndex = DirectCast(Me, IValueList).SelectedItemIndex

			' DropDownList style is tested first, so the Textbox getter is not reached in that
			' style. When no visible edit window shows the text, only the text element is
			' repainted.
			If Me.DropDownStyle = UltraComboStyle.DropDownList OrElse Nothing Is Me.Textbox OrElse Not Me.Textbox.Visible Then
				Me.UIElement.TextElement.Invalidate()
				Return
			End If

			If Not Nothing Is Me.Textbox Then
				' Selecting all leaves the new text highlighted, so the next keystroke
				' replaces it.
				Me.Textbox.SelectAll()
			End If


		End If
	End Sub

	''' <summary>
	''' programatically toggles the Dropdown
	''' </summary>
	Public Sub ToggleDropdown()
		' Opens or closes depending on IsDroppedDown; PerformComboAction uses this for
		' ToggleDropdown.
		If Me.IsDroppedDown Then
			Me.HideDropDown()
		Else
			Me.ShowDropDown()
		End If
	End Sub 'ToggleDropdown

	Friend Sub HideDropDown()
		DirectCast(Me, IValueList).CloseUp()
	End Sub


	Friend Sub ShowDropDown()
		' Rect is in client coordinates and is converted to screen coordinates for DropDown.
		' Its width is stretched to include the drop-down button. Example: Left 0 and a button
		' whose Right is 120 give width 121.
		Dim rect As Rectangle = Me.UIElement.Rect

		' Let the drop down extend to the right edge of the drop down button
		'
		rect.Width = Me.UIElement.DropDownButtonElement.Rect.Right + 1 - rect.Left

		' activate the UltraDropDownBase
		If TypeOf Me Is Infragistics.Win.IValueList Then
			' Activate makes this combo the list's owner before DropDown runs.
			DirectCast(Me, Infragistics.Win.IValueList).Activate(Me)
		End If

		' DropDown receives the screen rectangle, the last known item index and the current
		' text.
		DirectCast(Me, IValueList).DropDown(MyBase.RectangleToScreen(rect), Me.currentItemIndex, Me.Text)

		' In DropDownList style the element paints the text, so it is repainted after opening.
		If UltraComboStyle.DropDownList = Me.DropDownStyle Then
			Me.UIElement.TextElement.Invalidate()
		End If


	End Sub 'ShowDropDown


	''' <summary>
	''' With AutoSize on, Height is forced to IdealHeight before the base handles the resize.
	''' </summary>
	Protected Overrides Sub OnResize(ByVal eventArgs As System.EventArgs)

		Me.AdjustControlHeight()

		MyBase.OnResize(eventArgs)

		' The element covers the whole client area. VerifyChildElements(True) lays it out
		' again before the edit window takes its appearance.
		Me.UIElement.Rect = New Rectangle(New Point(0, 0), Me.Size)

		Me.UIElement.VerifyChildElements(True)

		Me.ApplyAppearanceToTextBox()

	End Sub

	''' <summary>
	''' The base runs first so Enabled already holds the new value.
	''' </summary>
	Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
		MyBase.OnEnabledChanged(e)
		' Enabled drives the edit window's visibility and its choice of disabled or normal
		' colors.
		Me.ApplyAppearanceToTextBox()
	End Sub

	' Determines whether an input key is processed by the control
	' rather than passed on to the windows forms library.
	'
	Protected Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
		' Modifier bits are masked off, so for example Shift+Down still counts as Down.
		Dim key As Keys = keyData And Keys.KeyCode

		' Intercept the arrow keys.
		'
		If key = Keys.Down OrElse key = Keys.Up OrElse _
			key = Keys.Left OrElse key = Keys.Right Then
			' Arrow keys are always claimed as input, whatever the key mappings say.
			Return True
		End If

		If MyBase.IsInputKey(keyData) Then
			Return True
		End If

		' Any other key is input only if the base claims it or a key mapping exists for it in
		' the current state flags.
		Return Me.KeyActionMappings.IsKeyMapped(keyData, CLng(Me.CurrentState))
	End Function

	''' <summary>
	''' True while the Text setter runs. It blocks re-entry from Value and ApplyDisplayText back
	''' into the setter, except during TextChanged.
	''' </summary>
	Private insideTextSetter As Boolean

	''' <summary>
	''' The complete text in the portion of the control to the right of the dropdown button. 
	''' </summary>
	''' <remarks>
	''' <p class="body">In DropDownList style, an empty string is returned when no item is selected.</p>
	''' </remarks>
	Public Overrides Property Text() As String
		Get
			' In DropDownList style an empty string is returned in design mode or when nothing
			' is selected, even if the base still holds older text.
			If Me.DropDownStyle = UltraComboStyle.DropDownList Then

				If Me.DesignMode Then
					Return String.Empty
				End If

				If DirectCast(Me, IValueList).SelectedItemIndex < 0 Then
					Return String.Empty
				End If

			End If

			Return MyBase.Text
		End Get
		Set(ByVal Value As String)

			' The comparison is against the stored base text, not the getter. In DropDownList
			' style with no selection, setting the stored text again returns early even though
			' the getter shows empty.
			If String.Equals(Value, MyBase.Text) Then
				Return
			End If

			' Runs unless another setter call is active. It also runs when called from a
			' TextChanged handler that an outer setter triggered.
			If Not Me.insideTextSetter OrElse Me.insideTextChanged Then
				Me.insideTextSetter = True

				Try
					MyBase.Text = Value
					' Skipped while the Value setter is assigning Text, so value and text
					' don't drive each other in a loop. The lookup receives a copy of
					' currentItemIndex, not the field. A failing lookup is swallowed, which
					' leaves the new text with the old Value.
					If Not Me.settingValue Then
						Try
							Dim tempIndex As Integer = Me.currentItemIndex
							Dim tempObject As Object = DirectCast(Me, IValueList).GetValue(Value, tempIndex)
							Me.Value = tempObject
						Catch
						End Try
					End If
				Finally
					' The flag is reset even if the base assignment throws.
					Me.insideTextSetter = False
				End Try

			End If
		End Set
	End Property

	''' <summary>
	''' Type-to-select for DropDownList style. The search compares first letters
	''' case-insensitively, starts one past the selection and wraps once. Example: rows Apple,
	''' Banana, Avocado with Apple selected; pressing a selects Avocado, and pressing a again
	''' wraps to Apple.
	''' </summary>
	Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)

		MyBase.OnKeyPress(e)

		If Not e.Handled AndAlso UltraComboStyle.DropDownList = Me.DropDownStyle Then

			Dim charactor As Char = Char.ToLower(e.KeyChar)
			Dim i As IValueList = CType(Me, IValueList)
			' A selection of -1 gives a start of 0, so the whole list is searched once with no
			' wrap.
			Dim itemIndex As Integer = System.Math.Max(0, 1 + i.SelectedItemIndex)
			Dim newItemIndex As Integer = -1

			For index As Integer = itemIndex To Me.Rows.Count - 1
				Dim text As String = i.GetText(index)
				If Not text Is Nothing AndAlso text.Length > 0 AndAlso Char.ToLower(text.Chars(0)) = charactor Then
					newItemIndex = index
					Exit For
				End If
			Next

			' The wrap pass runs only when the first pass started past row 0. It scans from
			' the top, so it can end on the same row that was already selected.
			If newItemIndex < 0 AndAlso itemIndex > 0 Then
				For index As Integer = 0 To Me.Rows.Count - 1
					Dim text As String = i.GetText(index)
					If Not text Is Nothing AndAlso text.Length > 0 AndAlso Char.ToLower(text.Chars(0)) = charactor Then
						newItemIndex = index
						Exit For
					End If
				Next
			End If

			' The selection changes only on a match; otherwise it stays as it was.
			If newItemIndex >= 0 Then
				i.SelectedItemIndex = newItemIndex
			End If

		End If

	End Sub

	''' <summary>
	''' The base runs first, so its handling of the key comes before Tab and Enter are processed
	''' here.
	''' </summary>
	Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
		MyBase.OnKeyDown(e)

		If e.KeyCode = Keys.Tab Then

			' Exceptions that Focus() may throw while moving the focus
			' shouldn't reach the Application's message loop.
			'
			Try
				' Tab moves forward and Shift+Tab moves backward.
				Me.SetFocusToNextControl(Not e.Shift)
			Catch
			End Try

		ElseIf e.KeyCode = Keys.Enter AndAlso Nothing IsNot Me.Textbox AndAlso Not Me.Textbox.InAutoEditMode Then
			' Enter key behaves like a click and copies the selected
			' drop down item into the text box.
			'
			Dim i As Integer = DirectCast(Me, IValueList).SelectedItemIndex
			' Nothing happens without a selected item. Otherwise the list closes first, the
			' selection then moves to ActiveRow, and the item's text is shown last. The
			' Textbox test above means Enter does nothing here in DropDownList style.
			If i >= 0 Then
				DirectCast(Me, IValueList).CloseUp()
				DirectCast(Me, IValueListOwner).OnSelectedItemChanged()
				Dim newString As String = DirectCast(Me, IValueList).GetText(i)
				Me.ApplyDisplayText(newString)
			End If
		End If
	End Sub

	''' <summary>
	''' Set in OnEnter and cleared in OnLeave. It lets OnGotFocus pass focus to the edit window
	''' while the control is entered, even when the parent is not a UserControl.
	''' </summary>
	Private insideUserControl As Boolean
	''' <summary>
	''' When True, neither OnGotFocus nor OnEnter moves focus into the edit window.
	''' </summary>
	Friend _suppressFocus As Boolean

	''' <summary>
	''' Focus is forwarded only when the parent is a UserControl or the control has been entered
	''' and not yet left.
	''' </summary>
	Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
		MyBase.OnGotFocus(e)

		If Not _suppressFocus Then
			If TypeOf Me.Parent Is UserControl _
				OrElse Me.insideUserControl _
				Then

				' In DropDownList style the element paints the text, so it is repainted to
				' match the new focus.
				If Me.DropDownStyle = UltraComboStyle.DropDownList Then
					Me.UIElement.TextElement.Invalidate()
				End If

				If Nothing IsNot Me.Textbox Then
					Try
						' The UI permission is asserted only when
						' DisposableObject.HasSamePublicKey accepts the edit window's type.
						' Any exception from asserting or focusing is swallowed, so focus
						' handling never throws from here.
						If DisposableObject.HasSamePublicKey(Me.Textbox.GetType) Then
							Dim uiPerm As New UIPermission(UIPermissionWindow.AllWindows)
							uiPerm.Assert()
						End If

						Me.Textbox.Focus()
					Catch
					End Try
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' The flag is set before anything else so that OnGotFocus, raised during this sequence,
	''' forwards focus.
	''' </summary>
	Protected Overrides Sub OnEnter(ByVal e As EventArgs)
		Me.insideUserControl = True

		' An existing visible edit window gets its text selected before the base runs. The
		' field is used so no edit window is created just to select text.
		If Nothing IsNot Me.comboBox AndAlso Me.comboBox.Visible Then
			Me.comboBox.SelectAll()
		End If

		MyBase.OnEnter(e)

		' DropDownList style has no edit window, so the element is repainted instead.
		If Me.DropDownStyle = UltraComboStyle.DropDownList Then
			Me.UIElement.TextElement.Invalidate()
		End If

		If Not _suppressFocus Then
			' The getter may create the edit window here; then focus moves into it, using the
			' same permission and exception handling as OnGotFocus.
			If Nothing IsNot Me.Textbox Then
				Try
					If DisposableObject.HasSamePublicKey(Me.Textbox.GetType) Then
						Dim uiPerm As New UIPermission(UIPermissionWindow.AllWindows)
						uiPerm.Assert()
					End If

					Me.Textbox.Focus()
				Catch
				End Try
			End If
		End If
	End Sub

	''' <summary>
	''' The flag is cleared before the base runs, so OnGotFocus stops forwarding once the
	''' control has been left.
	''' </summary>
	Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
		Me.insideUserControl = False
		MyBase.OnLeave(e)

		'if dropped down, close up on leaving
		If Me.IsDroppedDown Then
			Me.HideDropDown()
		End If

		' DropDownList style repaints the element. Otherwise the caret of a visible, non-empty
		' edit window moves to the start and scrolls there, so the beginning of long text
		' shows after leaving.
		If Me.DropDownStyle = UltraComboStyle.DropDownList Then
			Me.UIElement.TextElement.Invalidate()
		ElseIf Not Me.comboBox Is Nothing AndAlso Me.comboBox.Visible Then
			If Me.comboBox.Text.Length > 0 Then
				Me.comboBox.SelectionLength = 0
				Me.comboBox.SelectionStart = 0
				Me.comboBox.ScrollToCaret()
			End If
		End If

	End Sub

#Region "Perform Action Methods"

	''' <summary>
	''' Uses the all-actions table rather than the user's key mappings, so a programmatic call
	''' is limited only by the current state.
	''' </summary>
	Public Overridable Function PerformAction(ByVal actionCode As UltraComboAction) As Boolean
		Return Me.PerformAction(actionCode, False, False)
	End Function

	''' <summary>
	''' shift and control are passed on to the navigation and selection strategy; the key
	''' mappings are not consulted.
	''' </summary>
	Public Overridable Function PerformAction(ByVal actionCode As UltraComboAction, ByVal shift As Boolean, ByVal control As Boolean) As Boolean
		Return Me.PerformComboAction(actionCode, shift, control, False)
	End Function

	''' <summary>
	''' Built on first use and filled with every action. IsActionAllowed still checks each
	''' action against the state.
	''' </summary>
	Friend ReadOnly Property AllActionsMappings() As ComboKeyActionMappings
		Get
			If Nothing Is Me._allActionsMappings Then
				Me._allActionsMappings = New ComboKeyActionMappings
				Me._allActionsMappings.InitializeKeyActionMappingsToAllActions()
			End If
			Return Me._allActionsMappings
		End Get
	End Property
	Private _allActionsMappings As ComboKeyActionMappings

	''' <summary>
	''' ToggleDropdown, Dropdown and CloseDropdown skip the state check and always return True.
	''' Every other action is checked against the chosen mapping table, turned into a grid
	''' direction, and processed by the selection strategy for the item found. The result is
	''' True only when the strategy reports that it did something.
	''' </summary>
	Friend Function PerformComboAction(ByVal actionCode As UltraComboAction, ByVal shift As Boolean, ByVal control As Boolean, ByVal useKeyMappings As Boolean) As Boolean
		Dim isEnabled As Boolean

		' Handle the toggle drop down and close dropdown actions
		Select Case actionCode
			Case UltraComboAction.ToggleDropdown
				Me.ToggleDropdown()
				Return True
			Case UltraComboAction.Dropdown
				Me.ShowDropDown()
				Return True
			Case UltraComboAction.CloseDropdown
				Me.HideDropDown()
				Return True
		End Select

		isEnabled = True

		If useKeyMappings Then
			isEnabled = Me.KeyActionMappings.IsActionAllowed(actionCode, Me.CurrentState)
		Else
			isEnabled = Me.AllActionsMappings.IsActionAllowed(actionCode, Me.CurrentState)
		End If

		' Dont go any further if the action is not enabled
		'
		If Not isEnabled Then
			Return False
		End If


		' ConvertComboActionToGridAction throws for any action outside its list, so such an
		' action reaching this point throws rather than returning False.
		Dim uiElement As GridItemBase = _
			DisplayLayout.GetItemFromDirection(ConvertComboActionToGridAction(actionCode), shift, control)

		If Not uiElement Is Nothing Then
			' No item or no strategy yields False, with nothing changed.
			Dim strategy As ISelectionStrategy = DirectCast(Me, ISelectionManager).GetSelectionStrategy(uiElement)
			If Not strategy Is Nothing Then
				Dim bRet As Boolean = strategy.ProcessKeyBoardItem(uiElement, shift, control)

				' If the strategy did anything (selected/unselected, etc.) 
				' then change the active element.
				'

				If bRet Then
					' The list selection is pushed to ActiveRow, and OnActiveRowChange turns
					' that row into Value and text.
					DirectCast(Me, IValueListOwner).OnSelectedItemChanged()

					' If we're dropped down, scroll the new current row into view
					'
					If Me.IsDroppedDown Then
						' Only the first row scroll region is scrolled. TryCast passes Nothing
						' when the item is not a row.
						Me.DisplayLayout.RowScrollRegions(0).ScrollRowIntoView(TryCast(uiElement, UltraGridRow))
					End If

					' Repaints at once instead of waiting for the next paint message.
					MyBase.Update()
				End If

				Return bRet
			End If
		End If

		Return False

	End Function

	''' <summary>
	''' Only the six navigation actions are mapped. The NextRow starting value is always
	''' overwritten or replaced by the throw.
	''' </summary>
	Private Function ConvertComboActionToGridAction(ByVal comboAction As UltraComboAction) As UltraGridAction
		'convert from ComboAction to UltraGridAction
		Dim gridAction As UltraGridAction = UltraGridAction.NextRow

		Select Case comboAction
			Case UltraComboAction.FirstRow
				gridAction = UltraGridAction.FirstRowInGrid

			Case UltraComboAction.LastRow
				gridAction = UltraGridAction.LastRowInGrid

			Case UltraComboAction.NextRow
				gridAction = UltraGridAction.NextRow

			Case UltraComboAction.PrevRow
				gridAction = UltraGridAction.PrevRow

			Case UltraComboAction.PageDown
				gridAction = UltraGridAction.PageDownRow

			Case UltraComboAction.PageUp
				gridAction = UltraGridAction.PageUpRow

			Case Else
				Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_271"), Infragistics.Shared.SR.GetString("LE_ArgumentException_362"))

		End Select

		Return gridAction
	End Function

#End Region

	''' <summary>
	''' The base reaches the lazily created UltraComboUIElement through this property.
	''' </summary>
	Protected Overrides ReadOnly Property ControlUIElement() As Infragistics.Win.ControlUIElementBase
		Get
			Return Me.UIElement
		End Get
	End Property

	''' <summary>
	''' The flags are built as an Integer in CurrentState and widened to Long for the base.
	''' </summary>
	Protected Friend Overrides Function GetCurrentState() As Long

		Return CInt(Me.CurrentState)

	End Function

	''' <summary>
	''' Gives the base the same table IsInputKey and PerformKeyAction use.
	''' </summary>
	Protected Friend Overrides Function GetKeyActionMappings() As Infragistics.Win.KeyActionMappingsBase
		Return Me.KeyActionMappings
	End Function

	''' <summary>
	''' Created on first read by a plain constructor. Unlike AllActionsMappings, it is not
	''' filled with all actions here.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property KeyActionMappings() As ComboKeyActionMappings
		Get
			If Nothing Is Me._keyActionMappings Then
				Me._keyActionMappings = New ComboKeyActionMappings
			End If
			Return Me._keyActionMappings
		End Get
	End Property


	''' <summary>
	''' True only while InitializeLayout handlers run inside RaiseComboEvent.
	''' </summary>
	Protected Friend Overrides ReadOnly Property InInitializeLayout() As Boolean
		Get
			Return Me.EventManager.InProgress(ComboEventIds.InitializeLayout)
		End Get
	End Property

	''' <summary>
	''' The base passes the id as System.Enum, so it is turned back into ComboEventIds before
	''' the manager is asked.
	''' </summary>
	Protected Friend Overrides Function IsEventInProgress(ByVal eventId As System.Enum) As Boolean
		Dim comboEventId As ComboEventIds = CType(eventId, ComboEventIds)

		Return Me.EventManager.InProgress(comboEventId)
	End Function

#Region "ResolveAppearance"

	''' <summary>
	''' resolves an appearance based on its current settings and the settings of its ancestors
	''' </summary>
	''' <param name="appData">The AppearanceData structure to update with resolved values</param>
	''' <param name="requestedProps">The appearance properties that are to be resolved</param>
	Public Overloads Sub ResolveAppearance(ByRef appData As Infragistics.Win.AppearanceData, ByVal requestedProps As AppearancePropFlags)
		' merge the control's own appearance first
		If Me.HasAppearance Then
			' The control's own appearance is merged first, so its settings win over the
			' defaults below, which fill only properties still unset.
			Dim temp As AppearanceBase = Me._appearanceHolder.Appearance

			AppearanceData.MergeAppearance(appData, temp.Data, requestedProps)
		End If

		' Default colors for properties that are still unresolved
		If (requestedProps And AppearancePropFlags.BackColor) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.BackColor) Then
			appData.BackColor = System.Drawing.SystemColors.Window
			' Each defaulted property is removed from requestedProps. Example: with no
			' appearance, requesting BackColor and ForeColor fills Window and WindowText, the
			' flags drop to zero and the method returns. Properties filled by the merge stay
			' in requestedProps.
			requestedProps = requestedProps And (Not AppearancePropFlags.BackColor)
		End If
		If (requestedProps And AppearancePropFlags.BorderColor) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor) Then
			appData.BorderColor = System.Drawing.SystemColors.WindowFrame
			requestedProps = requestedProps And (Not AppearancePropFlags.BorderColor)
		End If
		If (requestedProps And AppearancePropFlags.BorderColor3DBase) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor3DBase) Then
			appData.BorderColor3DBase = System.Drawing.SystemColors.Control
			requestedProps = requestedProps And (Not AppearancePropFlags.BorderColor3DBase)
		End If
		If (requestedProps And AppearancePropFlags.ForeColor) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor) Then
			appData.ForeColor = System.Drawing.SystemColors.WindowText
			requestedProps = requestedProps And (Not AppearancePropFlags.ForeColor)
		End If

		' If no more props to resolve, return.
		'
		If requestedProps = 0 Then
			' Returns once every requested property has been filled by a default.
			Return
		End If

		If (requestedProps And AppearancePropFlags.ImageHAlign) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ImageHAlign) Then
			appData.ImageHAlign = HAlign.Left
			' Xor clears the bit here because the If above has just shown that it is set.
			requestedProps = requestedProps Xor AppearancePropFlags.ImageHAlign
		End If

		If (requestedProps And AppearancePropFlags.ImageVAlign) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ImageVAlign) Then
			appData.ImageVAlign = VAlign.Middle
			requestedProps = requestedProps Xor AppearancePropFlags.ImageVAlign
		End If

		' if the requestedProps contains TextHAlign and the resultant data doesn't, then set the 
		' TextHAlign to Left
		'
		If (requestedProps And AppearancePropFlags.TextHAlign) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.TextHAlign) Then
			appData.TextHAlign = HAlign.Left
			requestedProps = requestedProps Xor AppearancePropFlags.TextHAlign
		End If

		' if the requestedProps contains TextVAlign and the resultant data doesn't, then set the 
		' TextVAlign to Middle
		'
		If (requestedProps And AppearancePropFlags.TextVAlign) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.TextVAlign) Then
			appData.TextVAlign = VAlign.Middle
			requestedProps = requestedProps Xor AppearancePropFlags.TextVAlign
		End If

		If (requestedProps And AppearancePropFlags.ImageBackgroundStyle) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ImageBackgroundStyle) Then
			' Centered is the last default. Properties not handled in this method are left for
			' the caller.
			appData.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered
			requestedProps = requestedProps Xor AppearancePropFlags.ImageBackgroundStyle
		End If

	End Sub

#End Region

	''' <summary>
	''' Does nothing without an edit window; the field is tested so no window is created.
	''' Styling is resolved from this control's appearance and defaults through
	''' ResolveAppearance, using the fixed flag constant passed below.
	''' </summary>
	Friend Sub ApplyAppearanceToTextBox()
		If Not Me.comboBox Is Nothing Then
			Dim dummyAppData As New AppearanceData()

			' get all of the properties that the textElement looks at
			Me.ResolveAppearance(dummyAppData, CType(&H1FFFFFFFFL, AppearancePropFlags))


			' A disabled control hides its edit window.
			Me.Textbox.Visible = Me.Enabled
			' If disabled and BackColorDisabled is set, use it. Otherwise use the
			' resolved BackColor.
			'
			If Not Me.Enabled AndAlso dummyAppData.HasPropertyBeenSet(AppearancePropFlags.BackColorDisabled) Then
				' The disabled back color is used only when one was set; otherwise the
				' resolved back color is used even when disabled.
				Me.Textbox.BackColor = dummyAppData.BackColorDisabled
			Else
				Me.Textbox.BackColor = dummyAppData.BackColor
			End If

			' Fore color follows the same rule as back color.
			If Not Me.Enabled AndAlso dummyAppData.HasPropertyBeenSet(AppearancePropFlags.ForeColorDisabled) Then
				Me.comboBox.ForeColor = dummyAppData.ForeColorDisabled
			Else
				Me.comboBox.ForeColor = dummyAppData.ForeColor
			End If

			' Default and Left give Left; any HAlign value not listed keeps Left.
			Dim newTextAlign As HorizontalAlignment = HorizontalAlignment.Left

			Select Case dummyAppData.TextHAlign
				Case HAlign.Default, HAlign.Left
					newTextAlign = HorizontalAlignment.Left
				Case HAlign.Right
					newTextAlign = HorizontalAlignment.Right
				Case HAlign.Center
					newTextAlign = HorizontalAlignment.Center
			End Select

			Me.comboBox.TextAlign = newTextAlign

			' set to the fonts to the same fonts as the element
			If Not dummyAppData.IsSameFont(Me.Font, Me.comboBox.Font) Then
				' A font is built only when the resolved font differs from the edit window's.
				' The built font is disposed unless the edit window kept that exact instance
				' after the assignment.
				Dim f As Font = Me.Font
				Dim tempFont As Font = dummyAppData.CreateFont(Me.Font)
				If Not tempFont Is Nothing Then
					f = tempFont
				End If
				Me.Textbox.Font = f
				If Not tempFont Is Nothing AndAlso Not Object.ReferenceEquals(Me.Textbox.Font, tempFont) Then
					tempFont.Dispose()
				End If
				tempFont = Nothing
			End If


			' Pass the control's context menu on to the text box.
			Me.Textbox.ContextMenu = Me.ContextMenu
		End If
	End Sub

	Protected Overrides Sub OnPropertyChanged(ByVal e As Infragistics.Win.PropertyChangedEventArgs)

		' Only a change tagged PropertyIds.Appearance forces a full re-layout and a height
		' check. Every change marks the children dirty before the base runs.
		If Not e.ChangeInfo Is Nothing AndAlso TypeOf e.ChangeInfo.PropId Is PropertyIds AndAlso PropertyIds.Appearance = CType(e.ChangeInfo.PropId, PropertyIds) Then

			Me.UIElement.DirtyChildElements(True)
			Me.UIElement.VerifyChildElements(True)

			Me.AdjustControlHeight()

		End If

		Me.UIElement.DirtyChildElements()

		MyBase.OnPropertyChanged(e)

	End Sub

	Protected Overrides Sub OnBasePropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)
		' The base is called in Finally, so it runs even if the layout handling here throws.
		Try
			' Setting of the ui element dirty and verifying it applies to all appearances.
			'
			If Me.HasAppearance AndAlso propChange.Source Is Me._appearanceHolder.RootAppearance Then
				Me.UIElement.DirtyChildElements(True)
				Me.UIElement.VerifyChildElements(True)
				Me.AdjustControlHeight()

				' Pass the appearance change on explicitly.
				' 
				Me.NotifyPropChange(PropertyIds.Appearance, propChange)
			Else

				' Only changes coming from DisplayLayout are handled below; changes from other
				' sources just reach the base.
				If propChange.Source Is Me.DisplayLayout Then
					' A format-info change refreshes column and row formatting, dirties the
					' grid and rechecks height, since text size may change.
					If propChange.FindPropId(AppearancePropIds.FormatInfo) IsNot Nothing Then

						Me.DisplayLayout.ColFormatInfoChanged()
						Me.DisplayLayout.RowFormatInfoChangedNotification()
						Me.DisplayLayout.DirtyGridElement()

						Me.AdjustControlHeight()


					Else

						Select Case CType(propChange.PropId, PropertyIds)
							Case PropertyIds.Appearance, PropertyIds.CaptionAppearance
								Dim updateGrid As Boolean = True
								' Column and row format info are refreshed only when the
								' change carries no Trigger.
								If propChange.Trigger Is Nothing Then
									Me.DisplayLayout.ColFormatInfoChanged()
									Me.DisplayLayout.RowFormatInfoChangedNotification()
								End If

								' A change that includes ParentAppearance only repaints; any
								' other change dirties the grid element.
								If Not propChange.FindPropId(AppearancePropIds.ParentAppearance) Is Nothing Then
									updateGrid = False
								End If

								If updateGrid Then
									Me.DisplayLayout.DirtyGridElement(False)
								Else
									Me.Invalidate()
								End If


							' These properties follow the same rule as the appearances:
							' repaint only when ParentAppearance is involved, otherwise dirty
							' the grid element.
							Case PropertyIds.AlphaBlendEnabled, PropertyIds.RowConnectorStyle, PropertyIds.RowConnectorColor
								Dim update As Boolean = True
								If Not propChange.FindPropId(AppearancePropIds.ParentAppearance) Is Nothing Then
									update = False
								End If

								If update Then
									Me.DisplayLayout.DirtyGridElement(False)
								Else
									Me.Invalidate()
								End If

							Case PropertyIds.BorderStyle
								Me.DisplayLayout.DirtyGridElement()

							Case PropertyIds.Caption
								Me.DisplayLayout.DirtyGridElement()

							Case PropertyIds.Scrollbars
								Me.DisplayLayout.UIElement.DirtyChildElements()

							Case PropertyIds.RowScrollRegions, PropertyIds.ColScrollRegions
								' Hiding, a scroll bar change or a removal changes the region
								' layout, so the grid is dirtied; other region changes only
								' repaint.
								If Not propChange.FindPropId(PropertyIds.Hidden) Is Nothing OrElse Not propChange.FindPropId(PropertyIds.Scrollbar) Is Nothing OrElse Not propChange.FindPropId(PropertyIds.Remove) Is Nothing Then
									Me.DisplayLayout.DirtyGridElement()
								Else
									Me.Invalidate()
								End If

						End Select
					End If
				End If
			End If
		Finally
			MyBase.OnBasePropChanged(propChange)
		End Try
	End Sub

	''' <summary>
	''' Keyboard entry point; it uses the user's key mappings. actionCode must be an
	''' UltraComboAction value.
	''' </summary>
	Protected Friend Overrides Function PerformKeyAction(ByVal actionCode As System.Enum, ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean
		Return PerformComboAction(CType(actionCode, UltraComboAction), shiftKeyDown, ctlKeyDown, True)
	End Function

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property CurrentState() As UltraComboState
		Get
			' Flags are combined in a Long. Example: an active row, the list closed and
			' DropDown style give HasActiveRow or Editable.
			Dim state As Long = 0

			If Not Me.ActiveRow Is Nothing Then
				state = state Or UltraComboState.HasActiveRow
			End If

			If Me.IsDroppedDown Then
				state = state Or UltraComboState.IsDroppedDown
			End If

			If Me.DropDownStyle <> UltraComboStyle.DropDownList Then
				state = state Or UltraComboState.Editable
			End If

			' Narrowed to Integer before the enum conversion.
			Return CType(CInt(state), UltraComboState)
		End Get
	End Property

#Region "FindItemStartingWith"

	''' <summary>
	''' Selects the first item the list finds for the text and returns that item's text, or
	''' Nothing. The display member is set up first. When no display member resolves, nothing is
	''' selected and Nothing is returned.
	''' </summary>
	Friend Function SelectItemByText(ByVal startingText As String) As String
		'
		' Make sure the display member is set.
		'
		Me.SetDefaultMemberHelper()

		Dim memberName As String = Me.DisplayMemberResolved
		If memberName.Length < 1 Then
			Return Nothing
		End If

		' Nothing is searched as an empty string.
		If startingText Is Nothing Then
			startingText = String.Empty
		End If

		' Starts at -1, so a lookup that finds nothing clears the selection when index is
		' assigned below.
		Dim index As Integer = -1

		' find the item with the string value using the value list.
		'
		If Me._autoEdit Then
			' With AutoEdit on, the four-argument GetValue lookup is used; otherwise the
			' two-argument form is used.
			DirectCast(Me, IValueList).GetValue(startingText, index, 0, True)
		Else
			DirectCast(Me, IValueList).GetValue(startingText, index)
		End If

		' set the current selection
		DirectCast(Me, IValueList).SelectedItemIndex = index

		' An index outside the item range returns Nothing even though the selection has
		' already been set.
		If index >= 0 AndAlso index < DirectCast(Me, IValueList).ItemCount Then
			Return DirectCast(Me, IValueList).GetText(index)
		End If

		Return Nothing
	End Function

#End Region

#Region "AutoEdit"

	''' <summary>
	''' Read by SelectItemByText to choose between its two lookups.
	''' </summary>
	Private _autoEdit As Boolean

	''' <summary>
	''' Returns or sets whether or not typed text is used to return an item from the page in the combo.
	''' </summary>
	<LocalizedCategoryAttribute("LC_Behavior"), _
	LocalizedDescription("LD_UltraCombo_P_AutoEdit")> _
	Public Property AutoEdit() As Boolean
		Get
			Return Me._autoEdit
		End Get
		Set(ByVal Value As Boolean)
			' The change is announced only when the value actually changes.
			If Me._autoEdit <> Value Then
				Me._autoEdit = Value
				Me.NotifyPropChange(PropertyIds.AutoEdit)
			End If
		End Set
	End Property

#End Region

	''' <summary>
	''' Returns the manager whose functions involve events.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property EventManager() As ComboEventManager
		Get
			' Created on first use and kept for the control's lifetime, so the enabled and
			' in-progress state persists.
			If Nothing Is Me._eventManager Then
				Me._eventManager = New ComboEventManager(Me)
			End If
			Return Me._eventManager
		End Get
	End Property


	Friend Sub SyncTextFromValue()
		' Acts only when a value is stored and Text is empty, so text already shown is never
		' replaced.
		If Not valueObject Is Nothing Then

			' If an item has been selected, don't override it based on the value.
			'
			If Me.Text Is Nothing OrElse Me.Text.Length <= 0 Then

				' currentItemIndex is passed to the value-to-text lookup and then used as the
				' item's index.
				DirectCast(Me, IValueList).GetText(Me.valueObject, Me.currentItemIndex)

				'get the text for the current item
				DirectCast(Me, IValueList).SelectedItemIndex = Me.currentItemIndex
				Dim newText As String = ""
				If Me.currentItemIndex >= 0 Then
					newText = DirectCast(Me, IValueList).GetText(Me.currentItemIndex)
				End If
				' Text becomes empty when the value has no item. Setting Text here also runs
				' the setter's text-to-value lookup, because settingValue is False.
				Me.Text = newText
			End If
		End If
	End Sub

#Region "Value"

	''' <summary>
	''' Last known item index, -1 for none. Value, Text, ApplyDisplayText, ShowDropDown and
	''' OnActiveRowChange all read or write it.
	''' </summary>
	Private currentItemIndex As Integer
	''' <summary>
	''' Stored bound value. It may hold a value that has no item in the list, and the Value
	''' getter hides it in design mode.
	''' </summary>
	Private valueObject As Object
	''' <summary>
	''' True only inside OnActiveRowChange. It makes the setter skip its equality shortcuts, so
	''' a row change always resyncs and raises ValueChanged.
	''' </summary>
	Private inRowChange As Boolean
	''' <summary>
	''' True while the setter runs. Nested Value assignments are ignored, and the Text setter
	''' skips its value lookup.
	''' </summary>
	Private settingValue As Boolean

	<Bindable(True), DefaultValue(CStr(Nothing)), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overloads Property Value() As Object
		Get
			' Design mode always reports Nothing, while the stored value is kept.
			If Me.DesignMode Then
				Return Nothing
			End If
			Return Me.valueObject
		End Get
		Set(ByVal Value As Object)
			' An equal value returns early with no ValueChanged; for example, setting a boxed
			' 5 over a stored boxed 5 does nothing. The next check covers assigning Nothing
			' over Nothing.
			If Not Me.inRowChange AndAlso Not Value Is Nothing AndAlso Not Me.valueObject Is Nothing AndAlso Value.Equals(Me.valueObject) Then
				Return
			End If

			If Not Me.inRowChange AndAlso Value Is Me.valueObject Then
				Return
			End If

			' A nested assignment, such as one made by a ValueChanged handler, is silently
			' dropped.
			If Not Me.settingValue Then
				Me.settingValue = True

				Try
					Me.valueObject = Value

					' While Initializing, only the stored value changes; text, selection and
					' ValueChanged are left alone.
					If Not Me.Initializing Then

						' Nothing clears the index, the text and the list selection.
						If Me.valueObject Is Nothing Then
							Me.currentItemIndex = -1
							Me.Text = String.Empty

							DirectCast(Me, IValueList).SelectedItemIndex = Me.currentItemIndex
						Else
							' The list selection follows the index found for the value.
							DirectCast(Me, IValueList).GetText(Me.valueObject, Me.currentItemIndex)
							DirectCast(Me, IValueList).SelectedItemIndex = Me.currentItemIndex
							Dim newString As String = Nothing
							If Me.currentItemIndex >= 0 Then
								newString = DirectCast(Me, IValueList).GetText(Me.currentItemIndex)
							End If

							If Not newString Is Nothing Then

								' If in the autoedit mode, then don't change the text.
								'
								Dim inEditMode As Boolean = False
								' Outside auto-edit mode, ApplyDisplayText sets the text and
								' either selects it or redraws it. In auto-edit mode Text is
								' assigned directly. Both branches skip the assignment when
								' the text already matches.
								If Not Nothing Is Me.Textbox Then inEditMode = Me.Textbox.InAutoEditMode
								If Not inEditMode AndAlso Not Me.Text.Equals(newString) Then
									Me.ApplyDisplayText(newString)
								ElseIf Not Me.Text.Equals(newString) Then
									Me.Text = newString
								End If
							Else
								' A value with no matching item is kept, while the text and
								' selection are cleared.
								Me.Text = String.Empty
								Me.currentItemIndex = -1
								DirectCast(Me, IValueList).SelectedItemIndex = Me.currentItemIndex
							End If
						End If

						' ValueChanged is raised after the text and selection are in sync,
						' still inside settingValue.
						Me.UIElement.Invalidate()
						Me.RaiseComboEvent(ComboEventIds.ValueChanged, New System.EventArgs())
					End If
				Finally
					Me.settingValue = False
				End Try
			End If

		End Set
	End Property

#End Region

	Protected Friend Overrides Sub FireInitializeLayout(ByVal e As InitializeLayoutEventArgs)
		' The base handles the layout first, then InitializeLayout is raised. Unlike the other
		' Fire methods, there is no handler check before RaiseComboEvent.
		MyBase.FireInitializeLayout(e)
		RaiseComboEvent(ComboEventIds.InitializeLayout, e)
	End Sub

	Protected Overridable Sub OnInitializeLayout(ByVal e As InitializeLayoutEventArgs)
		' Invokes the handlers stored under EVENT_INITIALIZELAYOUT. Overrides must call the
		' base for them to run.
		Dim handler As InitializeLayoutEventHandler = CType(Events(EVENT_INITIALIZELAYOUT), InitializeLayoutEventHandler)

		If Not handler Is Nothing Then
			handler.Invoke(Me, e)
		End If
	End Sub

	Protected Overridable Sub OnAfterDropDown(ByVal e As EventArgs)
		' Called from RaiseComboEvent for AfterDropDown.
		Dim handler As EventHandler = CType(Events(EVENT_AFTERDROPDOWN), EventHandler)

		If Not handler Is Nothing Then
			handler.Invoke(Me, e)
		End If
	End Sub

	Protected Overridable Sub OnAfterCloseUp(ByVal e As EventArgs)
		' Called from RaiseComboEvent for AfterCloseUp.
		Dim handler As EventHandler = CType(Events(EVENT_AFTERCLOSEUP), EventHandler)

		If Not handler Is Nothing Then
			handler.Invoke(Me, e)
		End If
	End Sub

	Protected Overridable Sub OnBeforeDropDown(ByVal e As System.ComponentModel.CancelEventArgs)
		' Handlers share one CancelEventArgs, so the last handler to set Cancel decides.
		Dim handler As System.ComponentModel.CancelEventHandler = CType(Events(EVENT_BEFOREDROPDOWN), System.ComponentModel.CancelEventHandler)

		If Not handler Is Nothing Then
			handler.Invoke(Me, e)
		End If
	End Sub

	Protected Overrides Sub FireRowSelected(ByVal e As RowSelectedEventArgs)
		' Raised through RaiseComboEvent only when a handler is attached, so it gets the same
		' enabled check and re-entry bookkeeping as the other events.
		Dim handler As RowSelectedEventHandler = CType(Events(EVENT_ROWSELECTED), RowSelectedEventHandler)

		If Not handler Is Nothing Then
			Me.RaiseComboEvent(ComboEventIds.RowSelected, e)
		End If

	End Sub

	Protected Overridable Sub OnRowSelected(ByVal e As RowSelectedEventArgs)
		' Called from RaiseComboEvent for RowSelected.
		Dim handler As RowSelectedEventHandler = CType(Events(EVENT_ROWSELECTED), RowSelectedEventHandler)

		If Not handler Is Nothing Then
			handler.Invoke(Me, e)
		End If

	End Sub

	Protected Friend Overrides Sub FireInitializeRow(ByVal e As InitializeRowEventArgs)
		' Raised for each row only when a handler is attached, so rows are not bracketed by
		' event bookkeeping when nobody listens.
		Dim handler As InitializeRowEventHandler = CType(Events(EVENT_INITIALIZEROW), InitializeRowEventHandler)

		If Not handler Is Nothing Then
			Me.RaiseComboEvent(ComboEventIds.InitializeRow, e)
		End If
	End Sub


	Protected Friend Overrides Sub OnSelectingNextControl()

		' The drop down has to be closed when the focus is about to be moved to the next control.
		'
		If Me.IsDroppedDown Then
			Me.HideDropDown()
		End If

	End Sub

	Protected Overridable Sub OnInitializeRow(ByVal e As InitializeRowEventArgs)
		' Called from RaiseComboEvent for InitializeRow.
		Dim handler As InitializeRowEventHandler = CType(Events(EVENT_INITIALIZEROW), InitializeRowEventHandler)
		If Not handler Is Nothing Then
			handler.Invoke(Me, e)
		End If
	End Sub

	' we want to return false if the row can't become active
	Protected Friend Overrides Function OnActiveRowChange(ByVal newActiveRow As UltraGridRow, ByVal scrollIntoView As Boolean) As Boolean
		' No row clears Value and the displayed text and returns False.
		If newActiveRow Is Nothing Then
			Me.Value = Nothing
			Me.ApplyDisplayText(String.Empty)
			Return False
		End If

		' The row and its index are recorded before Value is set, so the setter's lookups
		' start from the new index.
		currentActiveRow = newActiveRow
		Me.currentItemIndex = currentActiveRow.Index
		' inRowChange makes the setter resync and raise ValueChanged even when the row's value
		' equals the stored one. Finally clears it if the setter throws.
		Me.inRowChange = True

		Try
			Me.Value = DirectCast(Me, IValueList).GetValue(Me.currentItemIndex)
		Finally
			Me.inRowChange = False
		End Try

		Return True
	End Function

	Protected Friend Overrides Function OnActiveRowCleared(ByVal update As Boolean) As Boolean
		' Only the row reference is dropped; Value, text and currentItemIndex stay as they
		' were.
		currentActiveRow = Nothing
		Return True
	End Function

#Region "Forwarded comboTextbox mouse events"

	Private Sub OnTextBoxClick(ByVal sender As Object, ByVal e As EventArgs)
		' Click has no coordinates, so it is forwarded unchanged.
		Me.OnClick(e)
	End Sub

	Private Sub OnTextBoxDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
		' DoubleClick is forwarded unchanged, like Click.
		Me.OnDoubleClick(e)
	End Sub

	Private Sub MapGridBagLocationFromTextBoxToGrid(ByRef gridBagLocation As Point)
		' With no edit window the point is left in edit-window coordinates.
		If Nothing Is comboBox Then
			Return
		End If

		' convert the location from the coordinate system of the text box to the control
		gridBagLocation = Me.comboBox.PointToScreen(gridBagLocation)
		gridBagLocation = Me.PointToClient(gridBagLocation)
	End Sub

	Private Sub OnTextBoxMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
		' Button, click count and wheel delta are copied; only the location is mapped before
		' the press reaches OnMouseDown.
		Dim newLocation As Point = New Point(e.X, e.Y)
		Me.MapGridBagLocationFromTextBoxToGrid(newLocation)
		Dim newMe As New MouseEventArgs(e.Button, e.Clicks, newLocation.X, newLocation.Y, e.Delta)
		Me.OnMouseDown(newMe)
	End Sub

	Private Sub OnTextBoxMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
		' Moves are mapped the same way as presses.
		Dim newLocation As Point = New Point(e.X, e.Y)
		Me.MapGridBagLocationFromTextBoxToGrid(newLocation)
		Dim newMe As New MouseEventArgs(e.Button, e.Clicks, newLocation.X, newLocation.Y, e.Delta)
		Me.OnMouseMove(newMe)
	End Sub

	Private Sub OnTextBoxMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
		' Releases are mapped the same way as presses.
		Dim newLocation As Point = New Point(e.X, e.Y)
		Me.MapGridBagLocationFromTextBoxToGrid(newLocation)
		Dim newMe As New MouseEventArgs(e.Button, e.Clicks, newLocation.X, newLocation.Y, e.Delta)
		Me.OnMouseUp(newMe)
	End Sub

	Private Sub OnTextBoxMouseHover(ByVal sender As Object, ByVal e As EventArgs)
		' Hover has no coordinates, so it is forwarded unchanged.
		Me.OnMouseHover(e)
	End Sub

	Private Sub OnTextBoxMouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
		' Wheel events keep their Delta and get a mapped location.
		Dim newLocation As Point = New Point(e.X, e.Y)
		Me.MapGridBagLocationFromTextBoxToGrid(newLocation)
		Dim newMe As New MouseEventArgs(e.Button, e.Clicks, newLocation.X, newLocation.Y, e.Delta)
		Me.OnMouseWheel(newMe)
	End Sub


#End Region


#Region "AutoSize"

	''' <summary>
	''' Height of the resolved font. Only the properties given by the flag constant are
	''' resolved, and the temporary font is disposed once its Height has been read.
	''' </summary>
	Friend ReadOnly Property TextHeight() As Integer
		Get
			' Get/calculate the height of the text element
			Dim appData As New AppearanceData
			Dim props As AppearancePropFlags = CType(&H3E00008L, AppearancePropFlags)

			Me.ResolveAppearance(appData, props)

			Dim f As Font = Me.Font
			Dim tempFont As Font = Nothing

			tempFont = appData.CreateFont(Me.Font)
			If Not tempFont Is Nothing Then
				f = tempFont
			End If

			Dim tempHeight As Integer = f.Height

			If Not tempFont Is Nothing Then
				tempFont.Dispose()
			End If
			tempFont = Nothing

			Return tempHeight
		End Get
	End Property

	Private ReadOnly Property IdealHeight() As Integer
		Get
			' Get/calculate the height of the text element
			'
			Dim tempHeight As Integer = Me.TextHeight

			' Border widths come from the UI element's own border style and sides.
			Dim borders As UIElementBorderWidths = Me.UIElement.GetBorderWidths(Me.UIElement.BorderStyle, Me.UIElement.BorderSides)

			' Example: a font height of 13, padding height 1 and one-pixel borders give 13 + 2
			' + 1 + 1 + 2 = 19.
			tempHeight += 2 * Me.Padding.Height + borders.Top + borders.Bottom + 2

			Return tempHeight
		End Get
	End Property

	Private Sub AdjustControlHeight()
		'this forces the editor to show the appropriate caret and text 
		'whenever an appearance changes
		Me.ApplyAppearanceToTextBox()

		' if the autosize property is set, then resize the combo based on the font 
		' height
		If Me.AutoSize Then
			' Height is set only with AutoSize on; otherwise the current height is kept.
			Me.Height = Me.IdealHeight
		End If
	End Sub

	''' <summary>
	''' Defaults to True, which is why ShouldSerializeAutoSize is true only for False.
	''' </summary>
	Private _autoSize As Boolean = True

	''' <summary>Indicates whether the Height of the control is adjusted automatically.
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_P_AutoSize"), _
	LocalizedCategoryAttribute("LC_Behavior")> _
	Public Shadows Property AutoSize() As Boolean
		Get
			Return Me._autoSize
		End Get
		Set(ByVal Value As Boolean)
			If Value <> Me._autoSize Then

				Me._autoSize = Value
				' Turning AutoSize off leaves the current height as it is.
				If Me._autoSize Then
					Me.AdjustControlHeight()
				End If

				Me.NotifyPropChange(PropertyIds.AutoSize)
			End If
		End Set
	End Property

	''' <summary>
	''' Returns true if the AutoSize property is set to a value other than its default (True).
	''' </summary>
	''' <returns>A booolean.</returns>
	Protected Friend Function ShouldSerializeAutoSize() As Boolean
		' Only False is persisted.
		Return Not Me._autoSize
	End Function

	''' <summary>
	''' Resets the AutoSize property to its default value (True). 
	''' </summary>
	Public Function ResetAutoSize() As Boolean
		' Always returns True, since the property has just been set.
		Me.AutoSize = True
		Return Me.AutoSize
	End Function

#End Region

#Region "Padding"

	''' <summary>
	''' Shared and assignable. _padding takes its value at construction, and
	''' ShouldSerializePadding and ResetPadding read it at call time.
	''' </summary>
	Friend Shared _defaultPadding As Integer = 1
	''' <summary>
	''' Padding starts as (_defaultPadding, _defaultPadding); the Textbox getter and IdealHeight
	''' read it.
	''' </summary>
	Private _padding As System.Drawing.Size = New Size(_defaultPadding, _defaultPadding)

	''' <summary>
	''' Gets or sets the padding between the text and the border.
	''' </summary>
	''' <value>The padding between the text and the border. The default value is 1, 1</value>
	<LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_UltraCombo_P_Padding")> _
	Public Shadows Property Padding() As System.Drawing.Size
		Get
			Return Me._padding
		End Get

		Set(ByVal Value As System.Drawing.Size)
			If Value <> Me._padding Then
				' Negative sizes are rejected. Validation runs only when the value differs,
				' and an equal value is a no-op.
				If Value.Width < 0 OrElse Value.Height < 0 Then
					Throw New ArgumentOutOfRangeException(Infragistics.Shared.SR.GetString("LER_Exception_326"), Value, Infragistics.Shared.SR.GetString("LER_Exception_327"))
				End If
				Me._padding = Value

				' Adjust the Height of the control based on the new padding.
				'
				Me.AdjustControlHeight()

				Me.NotifyPropChange(PropertyIds.Padding)
			End If
		End Set
	End Property

	''' <summary>
	''' Returns true if the Padding property was changed from its default value of 1, 1.
	''' </summary>
	''' <returns>A booolean.</returns>		
	Protected Function ShouldSerializePadding() As Boolean
		' Compares against the shared default as it is at call time.
		Return _defaultPadding <> Me._padding.Width OrElse _defaultPadding <> Me._padding.Height
	End Function

	''' <summary>
	''' Resets the Padding property to its default value of 1, 1.
	''' </summary>
	Public Sub ResetPadding()
		' Goes through the setter, so the height is recomputed and the change announced.
		Me.Padding = New Size(UltraCombo._defaultPadding, UltraCombo._defaultPadding)
	End Sub

	''' <summary>
	''' Overridden. Adjusts the height of the control and redraws the text portion.
	''' </summary>
	''' <param name="e">An EventArgs</param>
	Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
		MyBase.OnFontChanged(e)

		' The height follows the new font before the element is marked dirty.
		Me.AdjustControlHeight()

		Me.UIElement.DirtyChildElements(False)    ' dont propagate Dirty downward as they are pushed up
	End Sub

#End Region


#Region "Event Declarations"

	''' <summary>
	''' Each object is a unique key into the Events list. The On*, Fire* and custom event
	''' accessors all use the same key for a given event.
	''' </summary>
	Private Shared ReadOnly EVENT_INITIALIZELAYOUT As New Object
	Private Shared ReadOnly EVENT_INITIALIZEROW As New Object
	Private Shared ReadOnly EVENT_AFTERDROPDOWN As New Object
	Private Shared ReadOnly EVENT_AFTERCLOSEUP As New Object
	Private Shared ReadOnly EVENT_BEFOREDROPDOWN As New Object
	Private Shared ReadOnly EVENT_ROWSELECTED As New Object
	Private Shared ReadOnly EVENT_VALUECHANGED As New Object

	''' <summary>
	''' Event fired when the layout of the control is first available for modification.
	''' </summary>
	''' <remarks>
	''' <p class="body">The column collection has been created and is available in the <b>InitializeLayout</b> 
	''' event so changes may be made to the column layout.</p>
	''' </remarks>
	<LocalizedDescription("LD_UltraCombo_E_InitializeLayout")> _
	Public Custom Event InitializeLayout As InitializeLayoutEventHandler
		AddHandler(ByVal value As InitializeLayoutEventHandler)
			' Handlers are stored under their key in Events, where the On* methods look them
			' up.
			Me.Events.AddHandler(EVENT_INITIALIZELAYOUT, value)
		End AddHandler
		RemoveHandler(ByVal value As InitializeLayoutEventHandler)
			Me.Events.RemoveHandler(EVENT_INITIALIZELAYOUT, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs)
			' Reads the same Events entry that OnInitializeLayout invokes.
			Dim handler As InitializeLayoutEventHandler = CType(Me.Events(EVENT_INITIALIZELAYOUT), InitializeLayoutEventHandler)
			If handler IsNot Nothing Then handler.Invoke(sender, e)
		End RaiseEvent
	End Event

	''' <summary>
	''' Event triggered as the cells in each row are about to be displayed.
	''' </summary>
	''' <remarks>
	''' <p class="body">This event is triggered for every row as it is placed into the list.</p>
	''' </remarks>
	<LocalizedDescription("LD_UltraCombo_E_InitializeRow")> _
	Public Custom Event InitializeRow As InitializeRowEventHandler
		AddHandler(ByVal value As InitializeRowEventHandler)
			' Stored under EVENT_INITIALIZEROW, which FireInitializeRow checks before raising.
			Me.Events.AddHandler(EVENT_INITIALIZEROW, value)
		End AddHandler
		RemoveHandler(ByVal value As InitializeRowEventHandler)
			Me.Events.RemoveHandler(EVENT_INITIALIZEROW, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As InitializeRowEventArgs)
			Dim handler As InitializeRowEventHandler = CType(Me.Events(EVENT_INITIALIZEROW), InitializeRowEventHandler)
			If handler IsNot Nothing Then handler.Invoke(sender, e)
		End RaiseEvent
	End Event

	''' <summary>
	''' Event triggered after the list of values in the combo's dropdown has finished dropping down.
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_E_AfterDropDown")> _
	Public Custom Event AfterDropDown As EventHandler
		AddHandler(ByVal value As EventHandler)
			' Stored under EVENT_AFTERDROPDOWN, which FireAfterDropDown checks before raising.
			Me.Events.AddHandler(EVENT_AFTERDROPDOWN, value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			Me.Events.RemoveHandler(EVENT_AFTERDROPDOWN, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
			Dim handler As EventHandler = CType(Me.Events(EVENT_AFTERDROPDOWN), EventHandler)
			If handler IsNot Nothing Then handler.Invoke(sender, e)
		End RaiseEvent
	End Event

	''' <summary>
	''' Event triggered after the list of values in the combo's dropdown has closed up.
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_E_AfterCloseUp")> _
	Public Custom Event AfterCloseUp As EventHandler
		AddHandler(ByVal value As EventHandler)
			' Stored under EVENT_AFTERCLOSEUP, which FireAfterCloseUp checks before raising.
			Me.Events.AddHandler(EVENT_AFTERCLOSEUP, value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			Me.Events.RemoveHandler(EVENT_AFTERCLOSEUP, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
			Dim handler As EventHandler = CType(Me.Events(EVENT_AFTERCLOSEUP), EventHandler)
			If handler IsNot Nothing Then handler.Invoke(sender, e)
		End RaiseEvent
	End Event

	''' <summary>
	''' Event triggered before the dropdown list is about to drop.
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_E_BeforeDropDown")> _
	Public Custom Event BeforeDropDown As System.ComponentModel.CancelEventHandler
		AddHandler(ByVal value As System.ComponentModel.CancelEventHandler)
			' Stored under EVENT_BEFOREDROPDOWN. FireBeforeDropDown returns the Cancel these
			' handlers set.
			Me.Events.AddHandler(EVENT_BEFOREDROPDOWN, value)
		End AddHandler
		RemoveHandler(ByVal value As System.ComponentModel.CancelEventHandler)
			Me.Events.RemoveHandler(EVENT_BEFOREDROPDOWN, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
			Dim handler As System.ComponentModel.CancelEventHandler = CType(Me.Events(EVENT_BEFOREDROPDOWN), System.ComponentModel.CancelEventHandler)
			If handler IsNot Nothing Then handler.Invoke(sender, e)
		End RaiseEvent
	End Event

	''' <summary>
	''' Event fired after a row is selected.
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_E_RowSelected")> _
	Public Custom Event RowSelected As RowSelectedEventHandler
		AddHandler(ByVal value As RowSelectedEventHandler)
			' Stored under EVENT_ROWSELECTED, which FireRowSelected checks before raising.
			Me.Events.AddHandler(EVENT_ROWSELECTED, value)
		End AddHandler
		RemoveHandler(ByVal value As RowSelectedEventHandler)
			Me.Events.RemoveHandler(EVENT_ROWSELECTED, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As RowSelectedEventArgs)
			Dim handler As RowSelectedEventHandler = CType(Me.Events(EVENT_ROWSELECTED), RowSelectedEventHandler)
			If handler IsNot Nothing Then handler.Invoke(sender, e)
		End RaiseEvent
	End Event

	''' <summary>
	''' Event fired after the Value of the control changes.
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_E_ValueChanged")> _
	Public Custom Event ValueChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			' Stored under EVENT_VALUECHANGED. The Value setter raises the event after the
			' text has been synced.
			Me.Events.AddHandler(EVENT_VALUECHANGED, value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			Me.Events.RemoveHandler(EVENT_VALUECHANGED, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
			Dim handler As EventHandler = CType(Me.Events(EVENT_VALUECHANGED), EventHandler)
			If handler IsNot Nothing Then handler.Invoke(sender, e)
		End RaiseEvent
	End Event

#End Region

End Class
