Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.ComponentModel.Design
''' <summary>
''' Component that scales the host's child controls on every Resize of the host; LicenseManager
''' validates each new instance through ReSizeLicenseProvider.
''' </summary>
<LicenseProvider(GetType(ReSizeLicenseProvider)), ToolboxBitmap(GetType(ReSize))> _
  Public Class ReSize
      Inherits Component

#Region "Component Designer generated code"
      ''' <summary>
      ''' Designer-generated constructor: it runs the parameterless constructor first, so the
      ''' license check completes before the component is added to the container.
      ''' </summary>
      Public Sub New(ByVal Container As System.ComponentModel.IContainer)
          MyClass.New()
          'Required for Windows.Forms Class Composition Designer support
          Container.Add(Me)
      End Sub

      ''' <summary>
      ''' Sets the defaults and validates the license; if validation throws, two message boxes are
      ''' shown and the exception is rethrown, so no instance is produced.
      ''' </summary>
      Public Sub New()
          MyBase.New()

          'This call is required by the Component Designer.
          InitializeComponent()

          ' Enabled is set through the property, so its setter runs; no host container is
          ' attached yet and no site is assigned, so the setter only stores True here.
          AutoCenterFormOnLoad = False
          Enabled = True

          Try
              ' Validate calls the provider's GetLicense and throws when it returns no license;
              ' the license is kept so Dispose can release it.
              m_license = LicenseManager.Validate(GetType(ReSize), Me)
          Catch ex As System.Exception
              MsgBox("ReSize .NET - License Failure.", MsgBoxStyle.Critical)
              MsgBox("Please note that this error could be generaled as a result of embedded spaces in the name of your assembly.  See the ReSize .NET FAQ online for more details.", MsgBoxStyle.Information)
              ' Rethrown after the messages so the caller still sees the validation failure.
              Throw ex
          End Try
      End Sub

      'Component overrides dispose to clean up the component list.
      Protected Overloads Overrides Sub Dispose( ByVal disposing As Boolean )
          ' The license is released on both the disposing and finalizing paths, while designer
          ' components are disposed only when disposing is True.
          If Not ( m_license Is Nothing ) Then
              m_license.Dispose( )
              m_license = Nothing
          End If
          If disposing Then
              If Not (components Is Nothing ) Then
                  components.Dispose()
              End If
          End If
          MyBase.Dispose(disposing)
      End Sub

      'Required by the Component Designer
      Private components As System.ComponentModel.Container

      'Required for Component Designer support - do not modify the following Sub
      'It can be modified using the Component Designer
      'Do not modify it using the code editor.
      <System.Diagnostics.DebuggerStepThrough()> _
      Private Sub InitializeComponent()
      End Sub
#End Region

#Region "Private Members"
      ' Define members as private according
      ' to object oriented programming rules
      ' Properties should act as the gateway
      ' through which this information is passed.

      Private m_bAutoCenterFormOnLoad As Boolean
      Private m_bEnabled As Boolean
      Private m_sTag As String
      ''' <summary>
      ''' Current scale factors: host client size divided by the initial host size, recomputed on
      ''' each host Resize; the font factor is the smaller of the two.
      ''' </summary>
      Protected m_dHRatio As Double
      Private m_dWRatio As Double
      Private m_sFRatio As Single
      ''' <summary>
      ''' The last-applied factors start at 1, so the first baseline capture in
      ''' MK_CheckForChangedProperties divides by 1 and takes control sizes as they are.
      ''' </summary>
      Protected m_dLastHRatio As Double = 1
      Private m_dLastWRatio As Double = 1
      Private m_sLastFRatio As Single = 1
      ''' <summary>
      ''' Keyed by control instance, each value a ControlExtender holding that control's baseline
      ''' geometry; entries are added on first visit and removed only when Enabled is set to
      ''' False.
      ''' </summary>
      Private ControlExtenderCollection As New Hashtable
      ''' <summary>
      ''' Becomes True once IterateControls has visited at least one child; until then
      ''' ResizeAllControls keeps the last factors at 1.
      ''' </summary>
      Private m_DidFirstRealResizeOperation As Boolean = False
      Private m_HostContainer As Control
      ''' <summary>
      ''' Host client size that all factors are measured against; it stays zero until set through
      ''' the Initial properties, the Enabled setter or a design-time getter.
      ''' </summary>
      Private m_dInitialHostContainerHeight As Double
      Private m_dInitialHostContainerWidth As Double
      ''' <summary>
      ''' License obtained in the constructor, held until Dispose.
      ''' </summary>
      Private m_license As License = Nothing
#End Region

#Region "Public Properties"
      ''' <summary>
      ''' Raised once per control just before it is changed; handlers may change the ByRef values,
      ''' or set IgnoreControl to True to leave that control untouched on this pass.
      ''' </summary>
      <CategoryAttribute("ReSize Events"), BrowsableAttribute(True), _
           DescriptionAttribute("This event is called once for each control that is to be resized.")> _
           Public Event PreResize(ByVal ControlName As String, ByVal ControlType As String, ByRef NewTop As Integer, ByRef NewLeft As Integer, ByRef NewWidth As Integer, ByRef NewHeight As Integer, ByRef NewFontSize As Single, ByRef IgnoreControl As Boolean, ByVal CurrentControl As Control)

      ''' <summary>
      ''' About stores nothing; it gives the property grid an entry whose editor opens the about
      ''' dialog.
      ''' </summary>
      <EditorAttribute("SelreLio.Windows.Forms.ReSizeAboutUITypeEditor", GetType(System.Drawing.Design.UITypeEditor)), BrowsableAttribute(True)> _
      Public Property About() As String
          Get
          End Get
          Set(ByVal Value As String)
          End Set
      End Property

      ''' <summary>
      ''' Read by AutoCenterCallbackMethod when the host form raises Load.
      ''' </summary>
      <CategoryAttribute("Form Centering"), DescriptionAttribute("If this property is true the form will be centered each time it is loaded."), BrowsableAttribute(True)> _
          Public Property AutoCenterFormOnLoad() As Boolean
          ' Simply return the
          ' value stored in the
          ' private member variable
          Get
              Return m_bAutoCenterFormOnLoad
          End Get
          ' Set the private member
          ' variable to the value
          ' passed in via the "value"
          ' parameter.
          Set(ByVal Value As Boolean)
              m_bAutoCenterFormOnLoad = Value
          End Set
      End Property


      ''' <summary>
      ''' Turning resizing off and on changes which sizes count as the starting point for later
      ''' scaling.
      ''' </summary>
      <BrowsableAttribute(True), CategoryAttribute("Behavior"), DescriptionAttribute("Use this property to enable or disable resizing activity.")> _
      Public Property Enabled() As Boolean
          ' Simply return the
          ' value stored in the
          ' private member variable
          Get
              Return m_bEnabled
          End Get
          ' Set the private member
          ' variable to the value
          ' passed in via the "value"
          ' parameter.
          Set(ByVal Value As Boolean)
              ' Outside design mode, enabling takes the host's current client size as the new
              ' baseline, and disabling resets the last factors to 1 and drops every extender,
              ' so each control's baseline is captured afresh on the next resize.
              If Not DesignMode Then
                  If Value Then
                      '+ set variables back to resting state
                      If Not m_HostContainer Is Nothing Then
                          ' Example: if the form grew from 400 to 800 wide while disabled,
                          ' re-enabling makes 800 the baseline, so the next ratio is 1 and
                          ' controls do not jump.
                          m_dInitialHostContainerHeight = m_HostContainer.ClientSize.Height
                          m_dInitialHostContainerWidth = m_HostContainer.ClientSize.Width
                      End If
                  Else
                      'reset last ratios to default
                      m_dLastHRatio = 1
                      ' With the last factors at 1 and the extenders gone, the next pass takes
                      ' each control's current size as its baseline.
                      m_dLastWRatio = 1
                      m_sLastFRatio = 1
                      'dump the list of controls.
                      ControlExtenderCollection.Clear()
                  End If
              End If
              ' The flag is stored in design mode as well, where the rebaseline and the reset
              ' are skipped.
              m_bEnabled = Value
          End Set
      End Property


      <BrowsableAttribute(True), CategoryAttribute("Data"), DescriptionAttribute("User defined data associated with this control.")> _
      Public Property Tag() As String
          ' Simply return the
          ' value stored in the
          ' private member variable
          Get
              Return m_sTag
          End Get
          ' Set the private member
          ' variable to the value
          ' passed in via the "value"
          ' parameter.
          Set(ByVal Value As String)
              m_sTag = Value
          End Set
      End Property


      ''' <summary>
      ''' In design mode the getter finds the designer's root component, the form or user control
      ''' being designed, through IReferenceService and stores it; at run time it returns the
      ''' stored host.
      ''' </summary>
      <BrowsableAttribute(False)> _
      Public Property HostContainer() As Control
          'Simply return the
          ' value stored in the
          ' private member variable
          Get
              ' Only a sited component in design mode reaches the designer services; otherwise
              ' the stored field is returned unchanged.
              If DesignMode AndAlso Not Me.Site Is Nothing Then
                  Dim designerHost As IDesignerHost = CType(Me.Site.GetService(GetType(IDesignerHost)), IDesignerHost)
                  Dim host As Control = Nothing
                  If Not designerHost Is Nothing Then
                      host = DirectCast(designerHost.RootComponent, Control)
                  End If
                  Dim referenceService As IReferenceService = CType(Me.Site.GetService(GetType(IReferenceService)), IReferenceService)
                  If Not referenceService Is Nothing Then
                      m_HostContainer = DirectCast(referenceService.GetReference(host.Name), Control)
                  End If
              End If

              Return m_HostContainer
          End Get

          Set(ByVal Value As Control)
              'only allow the hostcontainer to be set once
              If m_HostContainer Is Nothing Then
                  ' Only the first assignment takes effect; later ones, even with a different
                  ' control, are ignored, so the handlers are attached once.
                  m_HostContainer = Value
                  ' Every Resize of the host runs ResizeAllControls.
                  AddHandler m_HostContainer.Resize, AddressOf ResizeAllControls
                  'only add the auto centering handler for a form
                  If TypeOf m_HostContainer Is Form Then
                      ' The Load handler is attached only for forms, so user-control hosts are
                      ' never centred.
                      AddHandler CType(m_HostContainer, Form).Load, AddressOf AutoCenterCallbackMethod
                  End If
              End If
      End Set
      End Property


      ''' <summary>
      ''' In design mode the getter returns the designed root's current client height, so whatever
      ''' reads this value gets the size seen in the designer.
      ''' </summary>
      <BrowsableAttribute(False)> _
      Public Property InitialHostContainerHeight() As Double
          'Simply return the
          Get
              ' Same root lookup as HostContainer, but only the client height is kept.
              If DesignMode AndAlso Not Me.Site Is Nothing Then
                  Dim designerHost As IDesignerHost = CType(Me.Site.GetService(GetType(IDesignerHost)), IDesignerHost)
                  Dim host As Control = Nothing
                  If Not designerHost Is Nothing Then
                      host = DirectCast(designerHost.RootComponent, Control)
                  End If
                  Dim referenceService As IReferenceService = CType(Me.Site.GetService(GetType(IReferenceService)), IReferenceService)
                  If Not referenceService Is Nothing Then
                      m_dInitialHostContainerHeight = DirectCast(referenceService.GetReference(host.Name), Control).ClientSize.Height

                  End If
              End If

              Return m_dInitialHostContainerHeight
          End Get

          Set(ByVal Value As Double)
              ' Accepts a value only while the field is still zero, so the first assignment
              ' wins; the Enabled setter and the design-time getters write the field directly
              ' and are not limited by this.
              If m_dInitialHostContainerHeight = 0 Then
                  m_dInitialHostContainerHeight = Value
              End If
          End Set
      End Property


      ''' <summary>
      ''' Width counterpart of InitialHostContainerHeight, with the same design-time lookup and
      ''' first-assignment rule.
      ''' </summary>
      <BrowsableAttribute(False)> _
      Public Property InitialHostContainerWidth() As Double
          'Simply return the
          Get
              If DesignMode AndAlso Not Me.Site Is Nothing Then
                  Dim designerHost As IDesignerHost = CType(Me.Site.GetService(GetType(IDesignerHost)), IDesignerHost)
                  Dim host As Control = Nothing
                  If Not designerHost Is Nothing Then
                      host = DirectCast(designerHost.RootComponent, Control)
                  End If
                  Dim referenceService As IReferenceService = CType(Me.Site.GetService(GetType(IReferenceService)), IReferenceService)
                  If Not referenceService Is Nothing Then
                      m_dInitialHostContainerWidth = DirectCast(referenceService.GetReference(host.Name), Control).ClientSize.Width
                  End If
              End If

              Return m_dInitialHostContainerWidth
          End Get
          Set(ByVal Value As Double)
              ' Ignored once a non-zero width has been stored.
              If m_dInitialHostContainerWidth = 0 Then
                  m_dInitialHostContainerWidth = Value
              End If
      End Set
      End Property

      ''' <summary>
      ''' Browsable read-only view of the design-time height; reading it in design mode also
      ''' overwrites the stored initial height, and outside design mode it returns the stored
      ''' baseline.
      ''' </summary>
      <BrowsableAttribute(True)> _
      Public ReadOnly Property DesignTimeHostContainerHeight() As Double
          'Simply return the
          Get
              If DesignMode AndAlso Not Me.Site Is Nothing Then
                  Dim designerHost As IDesignerHost = CType(Me.Site.GetService(GetType(IDesignerHost)), IDesignerHost)
                  Dim host As Control = Nothing
                  If Not designerHost Is Nothing Then
                      host = DirectCast(designerHost.RootComponent, Control)
                  End If
                  Dim referenceService As IReferenceService = CType(Me.Site.GetService(GetType(IReferenceService)), IReferenceService)
                  If Not referenceService Is Nothing Then
                      m_dInitialHostContainerHeight = DirectCast(referenceService.GetReference(host.Name), Control).ClientSize.Height

                  End If
              End If

              Return m_dInitialHostContainerHeight
          End Get


      End Property


      ''' <summary>
      ''' Width counterpart of DesignTimeHostContainerHeight, with the same side effect on the
      ''' stored initial width.
      ''' </summary>
      <BrowsableAttribute(True)> _
      Public ReadOnly Property DesignTimeHostContainerWidth() As Double
          'Simply return the
          Get
              If DesignMode AndAlso Not Me.Site Is Nothing Then
                  Dim designerHost As IDesignerHost = CType(Me.Site.GetService(GetType(IDesignerHost)), IDesignerHost)
                  Dim host As Control = Nothing
                  If Not designerHost Is Nothing Then
                      host = DirectCast(designerHost.RootComponent, Control)
                  End If
                  Dim referenceService As IReferenceService = CType(Me.Site.GetService(GetType(IReferenceService)), IReferenceService)
                  If Not referenceService Is Nothing Then
                      m_dInitialHostContainerWidth = DirectCast(referenceService.GetReference(host.Name), Control).ClientSize.Width
                  End If
              End If

              Return m_dInitialHostContainerWidth
          End Get

      End Property

#End Region

#Region "Public Methods"
  ''' <summary>
  ''' Centres the host form within its MDI parent or within the working area of the form's screen.
  ''' </summary>
  <CategoryAttribute("Form Centering"), BrowsableAttribute(True), DescriptionAttribute("Calling this method caused the parent form of ReSize to be centered in its container.")> _
      Public Sub CenterForm()

          'If my host is not a form exit the method
          If TypeOf (m_HostContainer) Is UserControl Then Exit Sub

          ' A host that is not a user control is treated as a form from here on.
          Dim MyForm As Form = DirectCast(m_HostContainer, Form)
          'or if the form is minimized or maximized
          If MyForm.WindowState <> FormWindowState.Normal Then Exit Sub

          ' Only a form in the Normal window state is moved.
          Dim newFormLocation As New Point
          'If we are centering an MDI container
          If Not (MyForm Is Nothing) And MyForm.IsMdiChild Then
              ' For an MDI child the position is computed from the parent's outer size; for
              ' example, a parent 1000 wide and a child 400 wide give X = 500 - 200 = 300.
              newFormLocation.Y = CType(((MyForm.MdiParent.Height / 2) - (MyForm.Height / 2)), Integer)
              newFormLocation.X = CType(((MyForm.MdiParent.Width / 2) - (MyForm.Width / 2)), Integer)
          Else
              Dim CurrentScreen As Screen
              Dim MyWorkingArea As Drawing.Rectangle
              'otherwise
              CurrentScreen = Screen.FromControl(MyForm)
              ' Other forms are centred against the working area of the screen they are on,
              ' offset by its top-left corner; for example, a 1920x1040 area at 0,0 and an
              ' 800x600 form give X = 960 - 400 = 560 and Y = 520 - 300 = 220.
              MyWorkingArea = CurrentScreen.WorkingArea
              newFormLocation.Y = MyWorkingArea.Top + CType(((MyWorkingArea.Height / 2) - (MyForm.Height / 2)), Integer)
              newFormLocation.X = MyWorkingArea.Left + CType(((MyWorkingArea.Width / 2) - (MyForm.Width) / 2), Integer)
          End If

          ' The whole location is set in one assignment.
          MyForm.Location = newFormLocation
      End Sub

      ''' <summary>
      ''' Host Resize handler: it recomputes the scale factors and pushes them through every
      ''' nested control.
      ''' </summary>
      Private Sub ResizeAllControls(ByVal sender As System.Object, ByVal e As System.EventArgs)
          '- this method iterates all controls and calls the internal resizecontrol
          '+ for each
          If m_bEnabled Then



              ' A zero client height or width is skipped, so controls are not collapsed to zero
              ' and their recorded values are left unchanged.
              If (m_HostContainer.ClientSize.Height <> 0) And (m_HostContainer.ClientSize.Width <> 0) Then

                  'calculate the resize ration
                  m_dHRatio = (m_HostContainer.ClientSize.Height / m_dInitialHostContainerHeight)
                  ' Example: baseline 400x300 and client 800x450 give a height ratio of 1.5 and
                  ' a width ratio of 2.0; the font ratio is the smaller, 1.5, so text is not
                  ' stretched past the tighter axis.
                  m_dWRatio = (m_HostContainer.ClientSize.Width / m_dInitialHostContainerWidth)


                  '+ in general height and weight will be the same, but
                  m_sFRatio = CType(System.Math.Min(m_dHRatio, m_dWRatio), System.Single)

                  ' Each control's baseline is checked and the current factors are applied
                  ' before the last factors are updated below.
                  IterateControls(m_HostContainer)

                  ' After a pass that reached at least one child, the current factors become the
                  ' last factors, which the next pass uses to recover baselines of controls
                  ' changed by other code.
                  If (m_DidFirstRealResizeOperation) Then    '+ if I have completed at least one actual resize
                      'set last ratios to current values so they can be used
                      m_dLastHRatio = m_dHRatio
                      m_dLastWRatio = m_dWRatio
                      m_sLastFRatio = m_sFRatio
                  Else
                      'set last ratios to default values so they are not used the first time around
                      m_dLastHRatio = 1
                      m_dLastWRatio = 1
                      m_sLastFRatio = 1
                  End If
              End If
          End If
      End Sub
#End Region

      ''' <summary>
      ''' Form Load handler; it centres only if AutoCenterFormOnLoad is True when Load fires.
      ''' </summary>
      Private Sub AutoCenterCallbackMethod(ByVal sender As System.Object, ByVal e As System.EventArgs)
          '- If we are to autocenter the host 
          If (m_bAutoCenterFormOnLoad) Then

              '?If my host is a form
              If TypeOf (m_HostContainer) Is Form Then
                  'then center it
                  CenterForm()
              End If
          End If
      End Sub

#Region "Internal Members"
      ''' <summary>
      ''' Walks the control tree depth first: a container's children are scaled before the
      ''' container itself, and the contents of nested user controls and forms are not entered,
      ''' though the user control itself is scaled.
      ''' </summary>
      Private Sub IterateControls(ByVal CControl As Control)
          Dim X As Integer
          For X = 0 To CControl.Controls.Count - 1
              ' Set inside the loop, so a host without children never marks a real resize.
              m_DidFirstRealResizeOperation = True
              '- we want to skip all MDICLIENTS since
              '- we don't cast internals on managed controls.  As we continue to
              '- test this product this may be removed in future releases.
              If (TypeOf (CControl.Controls.Item(X)) Is MdiClient = False) Then
                  'Get The Extended Control By Name.  If Its Not There - ADD IT
                  If Not ControlExtenderCollection.Contains(CControl.Controls.Item(X)) Then
                      ' A new extender starts with last values of -1, so its first check
                      ' normally captures every baseline from the control's current state.
                      Dim CX As New ControlExtender 'Make the control a bit smarter
                      ControlExtenderCollection.Add(CControl.Controls.Item(X), CX) 'Add the control to our collection
                      ' Each extender's event is forwarded through Fire_PreResize, so callers
                      ' subscribe once to ReSize.PreResize for all controls.
                      AddHandler CX.ControlExtender_PreResize, AddressOf Fire_PreResize
                  End If

                  ' Recursively call IterateControls if the control is a container
                  ' The DISABLE replacement checkbox forces screen refreshes constantly which triggers
                  ' recursive iteration.
                  ' so, I have added the NOT USERCONTROL to the next if statment

                  If CControl.Controls(X).Controls.Count > 0 Then
                      ' Children of user controls and forms are left alone; only their outer
                      ' bounds and font are scaled.
                      If (TypeOf (CControl.Controls.Item(X)) Is UserControl = False) And (TypeOf (CControl.Controls.Item(X)) Is Form = False) Then
                          IterateControls(CControl.Controls.Item(X))
                      End If
                  End If

                  ' The extender is now present for this control, either found or just added.
                  Dim CXT As ControlExtender
                  CXT = DirectCast(ControlExtenderCollection(CControl.Controls.Item(X)), ControlExtender)
                  ' Order matters: check recovers the baselines using the factors of the
                  ' previous pass, resize applies the new factors, and record stores the
                  ' resulting values for the next check.
                  CXT.MK_CheckForChangedProperties(CControl.Controls.Item(X), m_dLastHRatio, m_dLastWRatio, m_sLastFRatio)
                  CXT.MK_ResizeControl(CControl.Controls.Item(X), m_dHRatio, m_dWRatio, m_sFRatio)
                  CXT.MK_RecordLastValues(CControl.Controls.Item(X), m_dHRatio, m_dWRatio, m_sFRatio)

              End If
          Next
      End Sub

#Region "Passthrough Events"

      ''' <summary>
      ''' Forwards the extender's event unchanged; because the arguments are ByRef, handler
      ''' changes flow back into the extender's pending values.
      ''' </summary>
      Private Sub Fire_PreResize(ByVal ControlName As String, ByVal ControlType As String, ByRef NewTop As Integer, ByRef NewLeft As Integer, ByRef NewWidth As Integer, ByRef NewHeight As Integer, ByRef NewFontSize As Single, ByRef IgnoreControl As Boolean, ByVal CurrentControl As Control)
          RaiseEvent PreResize(ControlName, ControlType, NewTop, NewLeft, NewWidth, NewHeight, NewFontSize, IgnoreControl, CurrentControl)

      End Sub

#End Region
#End Region

#Region "Private Class ControlExtender"
      ''' <summary>
      ''' Holds one control's baseline geometry and font size, meaning its values at a ratio of 1,
      ''' plus the values last seen after resizing.
      ''' </summary>
      Private Class ControlExtender
          'Specify an event raised for each control we are going to extend and resize
          Friend Event ControlExtender_PreResize(ByVal ControlName As String, ByVal ControlType As String, ByRef NewTop As Integer, ByRef NewLeft As Integer, ByRef NewWidth As Integer, ByRef NewHeight As Integer, ByRef NewFontSize As Single, ByRef IgnoreControl As Boolean, ByVal CurrentControl As Control)

#Region "Public Members"
          ''' <summary>
          ''' Baselines: the control's size, position and font size in points when the factors are
          ''' 1.
          ''' </summary>
          Public m_dInitialHeight As Double
          Public m_dInitialWidth As Double
          Public m_dInitialTop As Double
          Public m_dInitialLeft As Double
          Public m_sInitialFontSize As Single
#End Region

#Region "Private Members"
          ' Define members as private according
          ' to object oriented programming rules
          ' Properties should act as the gateway
          ' through which this information is passed.
          Private m_iLastHeight As Integer = -1
          ''' <summary>
          ''' Last values start at -1, so the first check normally treats every property as
          ''' changed.
          ''' </summary>
          Private m_iLastWidth As Integer = -1
          Private m_iLastTop As Integer = -1
          Private m_iLastLeft As Integer = -1
          Private m_sLastFontSize As Single = -1
          ''' <summary>
          ''' Pending values are fields so they can be passed ByRef to PreResize handlers and read
          ''' back afterwards.
          ''' </summary>
          Private m_iNewHeight As Integer
          Private m_iNewWidth As Integer
          Private m_iNewTop As Integer
          Private m_iNewLeft As Integer
          Private m_sNewFontSize As Single
          Private m_bIgnoreControl As Boolean
          Private m_CreatedFont As Font
#End Region
#Region "Subs"
          ''' <summary>
          ''' A property that differs from the recorded value was changed by other code; its
          ''' baseline is recomputed by dividing out the last factor, for example a height set to
          ''' 90 under a last ratio of 1.5 gives a baseline of 60.
          ''' </summary>
          Public Sub MK_CheckForChangedProperties(ByVal CControl As Control, ByVal dLastHRatio As Double, ByVal dLastWRatio As Double, ByVal sLastFRatio As Single)
              '- if the control resized since last time I resized it
              '- grab its initial values

              If CControl.Height <> m_iLastHeight Then m_dInitialHeight = CControl.Height / dLastHRatio
              ' Width and Left use the width factor, while Height and Top use the height factor.
              If CControl.Width <> m_iLastWidth Then m_dInitialWidth = CControl.Width / dLastWRatio
              If CControl.Top <> m_iLastTop Then m_dInitialTop = CControl.Top / dLastHRatio
              If CControl.Left <> m_iLastLeft Then m_dInitialLeft = CControl.Left / dLastWRatio
              ' Font size is compared in points and divided by the last font factor.
              If CControl.Font.SizeInPoints <> m_sLastFontSize Then m_sInitialFontSize = CControl.Font.SizeInPoints / sLastFRatio

          End Sub

          ''' <summary>
          ''' Computes new bounds from the baselines and current factors, offers them to
          ''' PreResize, then applies them unless a handler asked to skip the control.
          ''' </summary>
          Public Sub MK_ResizeControl(ByVal CControl As Control, ByVal m_dHRatio As Double, ByVal m_dWRatio As Double, ByVal m_sFRatio As Single)

              ' Example: baseline height 40 and top 20 with a ratio of 1.5 give 60 and 30;
              ' conversion to Integer rounds to the nearest value, with halves going to the even
              ' number.
              m_iNewHeight = CType(m_dHRatio * m_dInitialHeight, Integer)
              m_iNewWidth = CType(m_dWRatio * m_dInitialWidth, Integer)
              m_iNewTop = CType(m_dHRatio * m_dInitialTop, Integer)
              m_iNewLeft = CType(m_dWRatio * m_dInitialLeft, Integer)

              ' Example: 8.25 points with a font ratio of 1.5 gives 12.375 points.
              m_sNewFontSize = m_sFRatio * m_sInitialFontSize

              ' Reset on every call, so a handler must set IgnoreControl each time it wants the
              ' control skipped.
              m_bIgnoreControl = False
              RaiseEvent ControlExtender_PreResize(CControl.Name, CControl.GetType.ToString, m_iNewTop, m_iNewLeft, m_iNewWidth, m_iNewHeight, m_sNewFontSize, m_bIgnoreControl, CControl)
              If Not m_bIgnoreControl Then
                  ' Clamping happens after the handlers run, so negative sizes become 0 and a
                  ' non-positive font size becomes 1; Top and Left are not clamped.
                  If m_iNewHeight < 0 Then m_iNewHeight = 0
                  If m_iNewWidth < 0 Then m_iNewWidth = 0
                  If m_sNewFontSize <= 0 Then m_sNewFontSize = 1


                  ' These values come from the baselines rather than from the control's current
                  ' size, so repeated passes do not pile up rounding error.
                  CControl.Height = m_iNewHeight
                  CControl.Width = m_iNewWidth
                  CControl.Top = m_iNewTop
                  CControl.Left = m_iNewLeft
                  ' The font keeps its family and style; this constructor takes the size in
                  ' points, matching the SizeInPoints used for the baseline.
                  Dim oldFont As Font = m_CreatedFont
                  m_CreatedFont = New Font(CControl.Font.FontFamily, m_sNewFontSize, CControl.Font.Style)
                  CControl.Font = m_CreatedFont
                  If Not oldFont Is Nothing Then oldFont.Dispose()


              End If

          End Sub

          ''' <summary>
          ''' The control's actual values are recorded, including after a skipped resize, so a
          ''' size the control adjusted itself is not taken for an outside change on the next
          ''' check.
          ''' </summary>
          Public Sub MK_RecordLastValues(ByVal CControl As Control, ByVal m_dHRatio As Double, ByVal m_dWRatio As Double, ByVal m_sFRatio As Single)
              'save new values
              m_iLastHeight = CControl.Height
              m_iLastWidth = CControl.Width
              m_iLastTop = CControl.Top
              m_iLastLeft = CControl.Left
              m_sLastFontSize = CControl.Font.SizeInPoints

          End Sub


#End Region
      End Class
#End Region

  End Class

  ''' <summary>
  ''' License provider for ReSize: it takes a saved key from the licensing context or reads a .lic
  ''' file beside the assembly, and checks either with IsKeyValid.
  ''' </summary>
  Public Class ReSizeLicenseProvider
      Inherits LicFileLicenseProvider
      ''' <summary>
      ''' Limits the dialog check to the first GetLicense call on this provider instance.
      ''' </summary>
      Private m_NaggedOnce As Boolean = False
      ''' <summary>
      ''' Returns Nothing when no valid key is found, which makes LicenseManager.Validate in the
      ''' ReSize constructor throw.
      ''' </summary>
      Public Overrides Function GetLicense( _
      ByVal context As System.ComponentModel.LicenseContext, _
      ByVal type As System.Type, _
      ByVal instance As Object, _
      ByVal allowExceptions As Boolean) As System.ComponentModel.License
          Dim primaryLicense As License = Nothing
          ' With no context, no key is looked up and only the one-time dialog check runs.
          If Not context Is Nothing Then
              ' First, to see if there is a saved key
              If context.UsageMode = LicenseUsageMode.Runtime Then
                  ' At run time a key saved into the context, such as one embedded in the
                  ' application, is tried before any file is read.
                  Dim key As String = context.GetSavedLicenseKey(type, Nothing)
                  If Not key Is Nothing And IsKeyValid(key, type) Then
                      primaryLicense = New ReSizeLicense(key)
                  End If
              End If
              ' The .lic file is read when no valid saved key was found, and always at design
              ' time.
              If primaryLicense Is Nothing Then
                  Dim chk As String
                  Dim I As Integer
                  Dim s As IO.Stream
                  Dim SR As IO.StreamReader
                  Dim ln As String
                  Dim APFN As String
                  Dim LICFN As String

                  ' The resolver supplies the assembly's file path; without it the module's
                  ' fully qualified name is used.
                  Dim resolver As ITypeResolutionService = CType(context.GetService(GetType(ITypeResolutionService)), ITypeResolutionService)
                  APFN = Nothing

                  If Not resolver Is Nothing Then
                      APFN = resolver.GetPathOfAssembly(type.Assembly.GetName())
                  End If
                  ' The call to ITypeResolutionService.GetPath returns an empty string
                  ' when the assembly name provided has no file path. This is true
                  ' for assemblies that are loaded from a byte array, such as components
                  ' loaded on remote machines. In this case, we simply use the FullyQualifiedName
                  ' of the module in this assembly instead.
                  If APFN Is Nothing Then APFN = type.Module.FullyQualifiedName

                  ' The license file is looked for in the directory of that path and named after
                  ' the full type name with a .lic extension.
                  Dim dirBase As String = IO.Path.GetDirectoryName(APFN)

                  'Get the file path
                  LICFN = dirBase & "\\" & type.FullName & ".lic"


                  ' With no license file, primaryLicense stays Nothing.
                  If IO.File.Exists(LICFN) Then
                      ' Primed with a non-marker value so the loop runs; it reads up to and
                      ' including a line that is exactly "%".
                      ln = "a"
                      s = New IO.FileStream(LICFN, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                      SR = New IO.StreamReader(s)

                      Do While ln <> "%" And Not ln Is Nothing
                          ln = SR.ReadLine
                      Loop
                      ' A file without the marker line ends the call here and returns no
                      ' license, skipping the saving of the key and the dialog check.
                      If ln Is Nothing Then
                          SR.Close()
                          Exit Function
                      Else
                          ln = Nothing
                      End If
                      ' Up to ten lines after the marker each add one character; reading stops
                      ' at end of file or at an empty line.
                      For I = 1 To 10
                          chk = SR.ReadLine
                          If chk Is Nothing Or Len(chk) = 0 Then Exit For
                          Try
                              ' The first character chooses the position: its character code
                              ' minus 64, plus 1, so a line starting with "C" (67) adds its 4th
                              ' character; any error while extracting clears the collected text.
                              ln = ln & Mid(chk, Asc(Mid(chk, 1, 1)) - 64 + 1, 1)

                          Catch
                              ln = Nothing
                          End Try
                      Next
                      ' The file is closed before the collected characters are turned into
                      ' digits and checked.
                      SR.Close()
                      ' The collected characters are turned into a digit string before
                      ' validation.
                      ln = Transpose(ln)
                      If IsKeyValid(ln, type) Then
                          primaryLicense = New ReSizeLicense(ln)
                      End If
                  End If


                  ' Take care to save the resulting primary license
                  ' key back into the context (without this call
                  ' the license key is not persisted in the generated
                  ' applets resources for example).
                  If Not primaryLicense Is Nothing Then
                      ' A valid key is written back to the context so it can be saved for
                      ' runtime use.
                      context.SetSavedLicenseKey(type, primaryLicense.LicenseKey)
                  End If
              End If
          End If
          ' The dialog check runs once per provider instance, whether or not a license was
          ' found.
          If m_NaggedOnce = False Then
              Dim theNag As New frmNag
              ' The dialog is shown only when the key equals this one literal value; the form is
              ' created even when it is not shown.
              If Not primaryLicense Is Nothing AndAlso primaryLicense.LicenseKey = "597289515" Then
                  theNag.ShowDialog()
              End If
              m_NaggedOnce = True
          End If
          Return primaryLicense

      End Function

      ''' <summary>
      ''' A key is valid when, read as a Long, it equals one of 20401 successive values of a
      ''' linear congruential sequence that starts from a fixed seed; a key that is not numeric
      ''' makes CLng throw instead of returning False.
      ''' </summary>
      Protected Overrides Function IsKeyValid( _
      ByVal key As String, ByVal type As Type) As Boolean
          Dim t As Long
          Dim i As Integer
          Const a As Long = 2796238921
          Const c As Long = 63496
          Const m As Long = 1345419857
          ' Each step multiplies by a, adds c and takes the remainder by m, so every value stays
          ' below m.
          t = 1582594621                           'Define the seed
          For i = 1 To 20401
              t = ((t * a) + c) Mod m
              If CLng(key) = t Then                    'compare the seed with the key
                  'At this point the result of If...then IsKeyValid is
                  'the return value, so it is not necessary to assign any
                  'value to IsKeyValid.
                  Return True
              End If
          Next i
          Return False
      End Function

      ''' <summary>
      ''' Turns each character into one digit: its 1-based position in the letters A to Y, reduced
      ''' below 10, so "A" becomes 1, "J" (10) becomes 0, "M" (13) becomes 3, and any other
      ''' character becomes 0.
      ''' </summary>
      Private Function Transpose(ByVal str As String) As String
          Dim b As Integer
          For a As Integer = 1 To Len(str)
              ' InStr returns 0 for characters not in the letter list, which passes through the
              ' loop as "0".
              b = InStr("ABCDEFGHIJKLMNOPQRSTUVWXY", Mid(str, a, 1))
              Do While b > 9
                  b = b - 10
              Loop
              ' The Mid statement replaces the character in place, so the length is kept; an
              ' empty or Nothing string skips the loop and is returned as it came.
              Mid(str, a, 1) = CStr(b)
          Next
          Return str
      End Function
  End Class
  ' This class represents a runtime license.
  ' Its public LicenseKey property can be
  ' used to retrieve the serial number corresponding
  ' to the license.
  Public Class ReSizeLicense
      Inherits License
      ''' <summary>
      ''' Holds only the key string; nothing else is stored.
      ''' </summary>
      Private m_LicenseKey As String
      Public Sub New(ByVal key As String)
          m_LicenseKey = key
      End Sub
      Public Overrides ReadOnly Property LicenseKey() As String
          Get
              Return m_LicenseKey
          End Get
      End Property

      ''' <summary>
      ''' There is nothing to release, so ReSize.Dispose can call this freely.
      ''' </summary>
      Public Overrides Sub Dispose()
      End Sub
  End Class
