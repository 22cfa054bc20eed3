Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Infragistics.Shared

#Region "GroupByBandLabelUIElement class"

''' <summary>
''' A class used to draw the band names in the GroupByBox.
''' </summary>
Public Class GroupByBandLabelUIElement
    Inherits UIElement

    ''' <summary>
    ''' Definition this label draws. It holds either a band or a column plus an optional
    ''' caption. It is replaced through SetButtonDefinition, so a cached label element can be
    ''' rebound to another button without being recreated.
    ''' </summary>
    Private buttonDefinition As GroupByBox.GroupByButtonDefinition

    ''' <summary>
    ''' The base element is built first so the element has a parent before the definition is
    ''' stored; the text child itself is created later by PositionChildElements.
    ''' </summary>
    Friend Sub New(parent As UIElement, buttonDef As GroupByBox.GroupByButtonDefinition)
        MyBase.New(parent)

        ' Set the button definition data member.
        '
        Me.SetButtonDefinition(buttonDef)
    End Sub

    ''' <summary>
    ''' Rebinds the label to another definition. If a text child is already present, its text is
    ''' refreshed to the new caption at once; otherwise the caption is applied when
    ''' PositionChildElements next creates or reuses the text element.
    ''' </summary>
    Friend Sub SetButtonDefinition(d As GroupByBox.GroupByButtonDefinition)
        Me.buttonDefinition = d

        ' get an existing text element
        Dim textElement As TextUIElement = DirectCast(UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(TextUIElement), True), TextUIElement)

        ' if we got one, then set the text
        If textElement IsNot Nothing Then
            ' Caption resolves through the definition's precedence: override text, then column
            ' header caption, then the band's add-button caption, then an empty string.
            textElement.Text = d.Caption
        End If
    End Sub

    ''' <summary>
    ''' Uses the <see cref="GroupByBox.BandLabelBorderStyleResolved"/>
    ''' property.
    ''' </summary>
    Public Overrides ReadOnly Property BorderStyle As UIElementBorderStyle
        Get
            ' Every band label takes its border from the owning box, so all labels share one
            ' style; a Default setting is mapped to a fixed style by
            ' BandLabelBorderStyleResolved.
            Return Me.GroupByBox.BandLabelBorderStyleResolved
        End Get
    End Property

    ''' <summary>
    ''' Found by asking the parent element's context chain for a GroupByBox on every access;
    ''' nothing is cached, so the element needs a parent before this is read.
    ''' </summary>
    Friend ReadOnly Property GroupByBox As GroupByBox
        Get
            Return DirectCast(MyBase.Parent.GetContext(GetType(GroupByBox), True), GroupByBox)
        End Get
    End Property

    ''' <summary>
    ''' Nothing for definitions built from a grouped column, because GetButtonDefinitions passes
    ''' no band for those.
    ''' </summary>
    Friend ReadOnly Property Band As UltraGridBand
        Get
            Return Me.buttonDefinition.Band
        End Get
    End Property

    ''' <summary>
    ''' Initializes appearance object with resolved property values.
    ''' </summary>
    ''' <param name="appearance">Appearance object to initialize.</param>
    ''' <param name="requestedProps">Requested properties.</param>
    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' After the band-label chain fills appData, the mask clears exactly the flag bits that
        ' ResolveBandLabelAppearance handed to MergeDefaultsFromBands, since this mask is the
        ' bitwise complement of the one used there. Because requestedProps is ByRef, the
        ' caller's later resolution only sees the bits still unresolved.
        Me.GroupByBox.ResolveBandLabelAppearance(appearance, requestedProps)
        requestedProps = requestedProps And CType(-65011721L, AppearancePropFlags)
    End Sub

    ''' <summary>
    ''' Used to position child elements.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        ' Reuse existing text and images elements.
        '
        Dim oldChildElements As UIElementsCollection = Me.childElementsCollection
        ' Detaches the current children so the element starts from an empty list. Only the
        ' text and image elements pulled out of the old collection below are carried over and
        ' re-added, which avoids reallocating them on every layout pass.
        Me.childElementsCollection = Nothing
        Dim textElement As TextUIElement = DirectCast(UIElement.ExtractExistingElement(oldChildElements, GetType(TextUIElement), True), TextUIElement)
        Dim imageElement As ImageUIElement = DirectCast(UIElement.ExtractExistingElement(oldChildElements, GetType(ImageUIElement), True), ImageUIElement)

        ' All placement happens inside the borders: the image is aligned within this
        ' rectangle, and whatever width remains becomes the text area.
        Dim rect As Rectangle = Me.RectInsideBorders
        Dim appData As AppearanceData
        appData = New AppearanceData()
        ' Requests a fixed set of appearance flags. InitAppearance then fills them through the
        ' box's band-label resolution, so image, alignment and text settings match those used
        ' by CalculateButtonSize when the label was measured.
        Dim flags As AppearancePropFlags = CType(16832L, AppearancePropFlags)

        ' Must run before ResolveImageSize, which reads the image and alignment from appData.
        Me.InitAppearance(appData, flags)

        Dim img As Image = Nothing
        Dim imageSize As Size = Size.Empty
        ' Pass in the height of the rect.
        '
        Me.GroupByBox.ResolveImageSize(appData, rect.Height, img, imageSize)

        ' When no image resolves, no image child is added, so a previously used image element
        ' is dropped from this label.
        If img IsNot Nothing Then
            If imageElement Is Nothing Then
                imageElement = New ImageUIElement(Me, img)
            Else
                imageElement.Image = img
            End If

            ' Scaled drawing makes the image fill the computed imgRect instead of drawing at
            ' its native size.
            imageElement.Scaled = True

            ' make sure that the scaling doesn't make the image larger than
            ' the rect.
            '
            If rect.Width > 2 AndAlso imageSize.Width > rect.Width - 2 Then
                imageSize.Width = rect.Width - 2
            End If

            ' Starts from the full interior so the alignment helpers below can place the image
            ' against rect's edges.
            Dim imgRect As Rectangle = rect

            imgRect.Width = imageSize.Width
            imgRect.Height = imageSize.Height

            ' The image is aligned horizontally and then vertically within rect according to
            ' the resolved image alignments.
            DrawUtility.AdjustHAlign(appData.ImageHAlign, imgRect, rect)
            DrawUtility.AdjustVAlign(appData.ImageVAlign, imgRect, rect)

            ' AdjustVAlign moves it to the edge so inflate to move it away from the border
            ' but not so far that it touches the text
            '
            If imgRect.Top = rect.Top Then
                imgRect.Y += 1
            ElseIf imgRect.Bottom = rect.Bottom Then
                imgRect.Y -= 1
            End If

            ' adjust the rect for the text
            '
            Select Case appData.ImageHAlign
                Case HAlign.Right
                    imgRect.X -= 1
                    rect.Width -= imgRect.Width + 1
                Case HAlign.Center
                Case Else
                    imgRect.X += 1
                    rect.Width -= imgRect.Width + 1
                    rect.X += imgRect.Width + 1
            End Select

            ' The final rect is set after all nudges so the drawn image matches the text area
            ' computed above.
            imageElement.Rect = imgRect
            ' The image is added before the text element, so both are in the new child list in
            ' that order.
            Me.ChildElements.Add(imageElement)
        End If

        ' The old text element is reused when one was found; otherwise a new one is created
        ' with the current caption.
        If textElement Is Nothing Then
            textElement = New TextUIElement(Me, Me.buttonDefinition.Caption)
        End If

        ' Assigned every time, so a reused element shows the caption of a definition swapped
        ' in by SetButtonDefinition.
        textElement.Text = Me.buttonDefinition.Caption

        ' Text gets whatever rect remains after the image carved out its part, or the full
        ' interior when there is no image or it is centered.
        textElement.Rect = rect
        Me.ChildElements.Add(textElement)
    End Sub
End Class

#End Region

''' <summary>
''' A class representing the GroupByBox special box.
''' </summary>
<Serializable()>
<TypeConverter(GetType(ExpandableObjectConverter))>
Public NotInheritable Class GroupByBox
    Inherits SpecialBoxBase
    Implements ISerializable

#Region "Constants"

    Friend Shared ReadOnly HeaderMargin As Integer = 8
    Friend Shared ReadOnly SmallMargin As Integer = 4
    ''' <summary>
    ''' LabelPadding is both the inset of the first button from the box's left and top edges and
    ''' the trailing margin added to the measured width and height in CalculateLabelsSize.
    ''' </summary>
    Friend Shared ReadOnly LabelPadding As Integer = 6
    Friend Shared ReadOnly BorderInset As Integer = 2
    ''' <summary>
    ''' Horizontal gap placed before every button in CalculateLabelsSize, including the first
    ''' one.
    ''' </summary>
    Friend Shared ReadOnly LabelSpacing As Integer = 10
    Friend Shared ReadOnly CardSpacing As Integer = 10
    Friend Shared ReadOnly CaptionInset As Integer = 6
    Friend Shared ReadOnly ItemGap As Integer = 3
    ''' <summary>
    ''' Height reported by CalculateLabelsSize when there are no buttons to lay out.
    ''' </summary>
    Friend Shared ReadOnly EmptyLabelHeight As Integer = 35

#End Region

    ''' <summary>
    ''' These two fields have no initializer; the constructor's Reset sets them through their
    ''' setters, and the deserialization constructor assigns them only from matching entries.
    ''' </summary>
    Private _bandLabelBorderStyle As UIElementBorderStyle
    Private _showBandLabels As ShowBandLabels

#Region "Member Variables"

    ''' <summary>
    ''' Both holders are created lazily by the appearance property getters and setters. Nothing
    ''' here means that appearance was never touched, which the Has... properties test so they
    ''' avoid allocating.
    ''' </summary>
    Private _bandLabelAppHolder As AppearanceHolder = Nothing
    Private _promptAppHolder As AppearanceHolder = Nothing
    Private _buttonBorderStyle As UIElementBorderStyle = UIElementBorderStyle.Default
    ''' <summary>
    ''' Full is the starting style. Reset does not touch it; only ResetStyle and the Style
    ''' setter change it after construction.
    ''' </summary>
    Private _style As GroupByBoxStyle = GroupByBoxStyle.Full

#End Region

#Region "Structure GroupByButtonDefinition"

    ''' <summary>
    ''' Describes one button in the box. Grouped-column buttons set Column and leave Band
    ''' Nothing; band labels set Band and leave Column Nothing. Label elements and size
    ''' calculations read the caption through Caption.
    ''' </summary>
    Friend Structure GroupByButtonDefinition
        Friend Sub New(band As UltraGridBand, column As UltraGridColumn, caption As String)
            Me.Band = band
            Me.Column = column
            Me.OverrideCaption = caption
        End Sub

        Friend OverrideCaption As String
        Friend Column As UltraGridColumn
        Friend Band As UltraGridBand

        ''' <summary>
        ''' Precedence is override text, then column header caption, then band add-button
        ''' caption, then empty. For example, a column header "Order" + newline + "Date" gets
        ''' the override "Order Date" from GetButtonDefinitions, so the override wins.
        ''' </summary>
        Friend ReadOnly Property Caption As String
            Get
                If Me.OverrideCaption IsNot Nothing Then
                    Return Me.OverrideCaption
                End If

                If Me.Column IsNot Nothing Then
                    Return Me.Column.Header.Caption
                End If

                If Me.Band IsNot Nothing Then
                    Return Me.Band.AddButtonCaptionResolved
                End If

                Return String.Empty
            End Get
        End Property
    End Structure

#End Region

#Region "GroupByBox constructor"

    ''' <summary>
    ''' GroupByBox constructor
    ''' </summary>
    ''' <param name="layout">The layout</param>
    Public Sub New(layout As UltraGridLayout)
        ' Reset runs after the base constructor so every serializable property starts at its
        ' default. The setters it calls fire change notifications against the layout passed
        ' in.
        MyBase.New(layout)
        Me.Reset()

        ' Since the GroupByBox is drawn outside the borders, default the 
        ' Hidden property to false instead of true.
        '
        Me.Hidden = False
    End Sub

#End Region

#Region "CopyFrom"
    Friend Overrides Sub CopyFrom(sourceSpecialBoxBase As SpecialBoxBase, categories As PropertyCategories)
        ' The base class copies its own shared settings first, whatever categories are passed;
        ' the GroupByBox-specific values follow only under the General category.
        MyBase.CopyFrom(sourceSpecialBoxBase, categories)

        ' only do the rest if we have the General prop category
        If (categories And PropertyCategories.General) = 0 Then
            Return
        End If

        ' A source of another special-box type carries none of these properties, so the copy
        ' stops after the base part.
        Dim sourceGroupByBox As GroupByBox = TryCast(sourceSpecialBoxBase, GroupByBox)

        If sourceGroupByBox Is Nothing Then
            Return
        End If

        ' clone the appearance, note we can only clone the appholder, not the object
        '
        If sourceGroupByBox._bandLabelAppHolder IsNot Nothing Then
            ' The holder is cloned rather than shared, so later edits on one box don't affect
            ' the other. When the source has no holder, this box keeps whatever holder it
            ' already has.
            Me._bandLabelAppHolder = sourceGroupByBox._bandLabelAppHolder.Clone()
        End If

        ' copy over the base class properties
        '
        Me.BandLabelBorderStyle = sourceGroupByBox.BandLabelBorderStyle
        Me.ShowBandLabels = sourceGroupByBox.ShowBandLabels
        Me.ButtonBorderStyle = sourceGroupByBox._buttonBorderStyle
        ' Style is copied into the field directly, so no GroupByBoxStyle notification is
        ' raised and no enum check is done.
        Me._style = sourceGroupByBox._style
    End Sub
#End Region

#Region "ShouldSerialize and Reset Methods"

    ''' <summary>
    ''' Returns true if property values need to be serialized.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ShouldSerialize() As Boolean
        ' The whole box is written out as soon as any one piece differs from its default;
        ' OrElse stops at the first true check.
        Return MyBase.ShouldSerialize() OrElse
            Me.ShouldSerializeBandLabelAppearance() OrElse
            Me.ShouldSerializeBandLabelBorderStyle() OrElse
            Me.ShouldSerializeShowBandLabels() OrElse
            Me.ShouldSerializeButtonBorderStyle() OrElse
            Me.ShouldSerializePromptAppearance() OrElse
            Me.ShouldSerializeStyle()
    End Function

    ''' <summary>
    ''' Resets properties. Causes ShouldSerialize methods to return false.
    ''' </summary>
    Public Overrides Sub Reset()
        ' Base properties are reset first, then each property of this box. Style is left as it
        ' is; ResetStyle handles that one.
        MyBase.Reset()

        Me.ResetBandLabelAppearance()
        Me.ResetBandLabelBorderStyle()
        Me.ResetShowBandLabels()
        Me.ResetButtonBorderStyle()

        Me.ResetPromptAppearance()
    End Sub
#End Region

#Region "OnSubObjectPropChanged"

    ''' <summary>
    ''' Called when a sub obect's property has changed.
    ''' </summary>
    ''' <param name="propChange">Object that describes the property change information.</param>
    Protected Overrides Sub OnSubObjectPropChanged(propChange As PropChangeInfo)
        ' The base class gets the first chance to claim the change. If it does not, changes
        ' coming from the band-label appearance's root object are reported under
        ' BandLabelAppearance. Every other sub-object change, prompt appearance included, is
        ' reported as a general GroupByBox change.
        If Not Me.SpecialBoxBasePropChanged(propChange) Then
            If Me.HasBandLabelAppearance AndAlso Me._bandLabelAppHolder.RootAppearance Is propChange.Source Then
                MyBase.NotifyPropChange(PropertyIds.BandLabelAppearance, propChange)
                Return
            End If

            MyBase.NotifyPropChange(PropertyIds.GroupByBox, propChange)
        End If
    End Sub

#End Region

#Region "DefaultPrompt"

    ''' <summary>
    ''' The prompt text depends on card view. If the first band is in card view, the single-band
    ''' card-view text is used. Otherwise, if the display shows several bands and any non-hidden
    ''' child band is in card view, the multi-band text is used. For example, with three bands,
    ''' a multi-band view and a visible band 2 in card view, the result is the multi-band text.
    ''' Without a layout or bands, the general prompt is returned.
    ''' </summary>
    Friend Overrides ReadOnly Property DefaultPrompt As String
        Get
            If Me.Layout IsNot Nothing AndAlso Me.Layout.Bands.Count > 0 Then
                If Me.Layout.Bands(0).CardView Then
                    Return Infragistics.Shared.SR.GetString("GroupByBoxDefaultPromptSingleBandCardView")
                End If

                If Me.Layout.Bands.Count > 1 AndAlso Me.Layout.ViewStyleImpl.IsMultiBandDisplay Then
                    ' The loop starts at 1 because band 0 was already tested above; hidden
                    ' child bands are skipped.
                    For i As Integer = 1 To Me.Layout.Bands.Count - 1
                        If Not Me.Layout.Bands(i).HiddenResolved AndAlso Me.Layout.Bands(i).CardView Then
                            Return Infragistics.Shared.SR.GetString("GroupByBoxDefaultPromptMultiBandCardView")
                        End If
                    Next
                End If
            End If
            Return Infragistics.Shared.SR.GetString("GroupByBoxDefaultPrompt")
        End Get
    End Property

#End Region

#Region "DefaultHidden"

    Friend Overrides ReadOnly Property DefaultHidden As Boolean
        Get
            ' Since the GroupByBox is drawn outside the borders, default the 
            ' Hidden property to false instead of true.
            '
            Return False
        End Get
    End Property

#End Region

#Region "BandLabelAppearance"

    ''' <summary>
    ''' Determines the appearance of the button area's grouped band name(s) and band add button(s).
    ''' </summary>
    ''' <value>An <see cref="Infragistics.Win.AppearanceBase">Appearance Object</see> used to customize the appearance of the band labels in the GroupByBox.</value>
    ''' <remarks>
    ''' <p class="body">This appearance can be used to customize band label shown in the GroupByBox.</p>
    ''' </remarks>
    <LocalizedDescription("LD_GroupByBox_P_BandLabelAppearance")>
    <LocalizedCategory("LC_Appearance")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property BandLabelAppearance As AppearanceBase
        Get
            ' Reading the property allocates the holder and subscribes it so appearance edits
            ' reach OnSubObjectPropChanged. Use HasBandLabelAppearance to test without
            ' allocating.
            If Me._bandLabelAppHolder Is Nothing Then
                Me._bandLabelAppHolder = New AppearanceHolder()
                AddHandler Me._bandLabelAppHolder.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            End If

            ' Each access rebinds the holder to the layout's current Appearances collection,
            ' so it follows a layout whose collection was replaced.
            If Me.Layout IsNot Nothing Then
                Me._bandLabelAppHolder.Collection = Me.Layout.Appearances
            End If

            Return Me._bandLabelAppHolder.Appearance
        End Get

        Set(value As AppearanceBase)
            ' Assigning the same appearance instance that is already held is a no-op with no
            ' notification; any other value, or a first assignment, is stored and announced.
            If Me._bandLabelAppHolder Is Nothing OrElse Not Me._bandLabelAppHolder.HasAppearance OrElse Me._bandLabelAppHolder.Appearance IsNot value Then
                If Me._bandLabelAppHolder Is Nothing Then
                    Me._bandLabelAppHolder = New AppearanceHolder()
                    AddHandler Me._bandLabelAppHolder.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
                End If

                If Me.Layout IsNot Nothing Then
                    Me._bandLabelAppHolder.Collection = Me.Layout.Appearances
                End If

                Me._bandLabelAppHolder.Appearance = value

                MyBase.NotifyPropChange(PropertyIds.BandLabelAppearance, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns a value indicating whether the <see cref="BandLabelAppearance"/> has been allocated.
    ''' </summary>
    ''' <value>Returns True if the <see cref="BandLabelAppearance"/>  has been allocated.</value>
    ''' <remarks>
    ''' <p class="note"><b>Note:</b> Use the HasAppearance property before accessing the <see cref="BandLabelAppearance"/> if you want to avoid 
    ''' allocating an <see cref="AppearanceBase"/> if one doesn't exist already.</p>
    ''' </remarks>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property HasBandLabelAppearance As Boolean
        Get
            Return (Me._bandLabelAppHolder IsNot Nothing) AndAlso (Me._bandLabelAppHolder.HasAppearance)
        End Get
    End Property

#End Region

#Region "PromptAppearance"

    ''' <summary>
    ''' Determines the appearance of the GroupByBox's prompt text. 
    ''' </summary>
    ''' <value>An <see cref="Infragistics.Win.AppearanceBase">Appearance Object</see> used to customize the appearance of the prompt.</value>
    ''' <remarks>
    ''' <p class="body">This appearance can be used to customize the prompt in the GroupByBox.</p>
    ''' <para class="note"> <b>NOTE:</b> It does not affect the prompt text color when <see cref="Style"/> is set to <b>Inline</b>.</para>
    ''' </remarks>
    ''' <seealso cref="GroupByBox.BandLabelAppearance"/>
    <LocalizedDescription("LD_GroupByBox_P_PromptAppearance")>
    <LocalizedCategory("LC_Appearance")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property PromptAppearance As AppearanceBase
        Get
            ' Same lazy pattern as BandLabelAppearance: the first read allocates and
            ' subscribes the holder, and later reads rebind it to the layout's Appearances
            ' collection.
            If Me._promptAppHolder Is Nothing Then
                Me._promptAppHolder = New AppearanceHolder()
                AddHandler Me._promptAppHolder.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            End If

            If Me.Layout IsNot Nothing Then
                Me._promptAppHolder.Collection = Me.Layout.Appearances
            End If

            Return Me._promptAppHolder.Appearance
        End Get

        Set(value As AppearanceBase)
            ' As with the band-label setter, only a different instance, or the first value, is
            ' stored and triggers a PromptAppearance notification.
            If Me._promptAppHolder Is Nothing OrElse Not Me._promptAppHolder.HasAppearance OrElse Me._promptAppHolder.Appearance IsNot value Then
                If Me._promptAppHolder Is Nothing Then
                    Me._promptAppHolder = New AppearanceHolder()
                    AddHandler Me._promptAppHolder.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
                End If

                If Me.Layout IsNot Nothing Then
                    Me._promptAppHolder.Collection = Me.Layout.Appearances
                End If

                Me._promptAppHolder.Appearance = value

                MyBase.NotifyPropChange(PropertyIds.PromptAppearance, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns a value indicating whether the <see cref="PromptAppearance"/> has been allocated.
    ''' </summary>
    ''' <value>Returns True if the <see cref="PromptAppearance"/>  has been allocated.</value>
    ''' <remarks>
    ''' <p class="note"><b>Note:</b> Use the HasAppearance property before accessing the <see cref="PromptAppearance"/> if you want to avoid 
    ''' allocating an <see cref="AppearanceBase"/> if one doesn't exist already.</p>
    ''' </remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property HasPromptAppearance As Boolean
        Get
            Return (Me._promptAppHolder IsNot Nothing) AndAlso (Me._promptAppHolder.HasAppearance)
        End Get
    End Property

    ''' <summary>
    ''' Returns true if the <see cref="PromptAppearance"/> property's value has changed from its 
    ''' default state or if the properties in its <see cref="AppearanceBase"/> object need to 
    ''' be serialized because they have non-default values or are set to localized resource strings.
    ''' </summary>
    ''' <returns>True or false, depending on whether the property should be serialized.</returns>
    Public Function ShouldSerializePromptAppearance() As Boolean
        ' HasPromptAppearance is checked first so asking whether to serialize never allocates
        ' a holder.
        Return (Me.HasPromptAppearance AndAlso Me._promptAppHolder.ShouldSerialize())
    End Function

    ''' <summary>
    ''' Resets the <see cref="PromptAppearance"/> property to its default state.
    ''' </summary>
    Public Sub ResetPromptAppearance()
        ' Reset clears the held appearance but keeps the holder and its event subscription, so
        ' a later assignment reuses it.
        If Me._promptAppHolder IsNot Nothing Then
            Me._promptAppHolder.Reset()
        End If
    End Sub

#End Region

#Region "ShowBandLabelsResolved"

    Friend ReadOnly Property ShowBandLabelsResolved As ShowBandLabels
        Get
            ' An explicit setting wins. Under Default, a single-band view shows no labels;
            ' otherwise intermediate-band labels are used unless they would not fit. For
            ' example, a container 300 pixels wide inside its borders with labels measuring
            ' 420 resolves to None. With no container element yet, the result is
            ' IntermediateBandsOnly without measuring.
            If Me.ShowBandLabels = Infragistics.Win.UltraWinGrid.ShowBandLabels.Default Then
                If Me.Layout.ViewStyle = ViewStyle.SingleBand Then
                    Return Infragistics.Win.UltraWinGrid.ShowBandLabels.None
                End If

                Dim groupByBoxContainerElem As UIElement = Me.Layout.GetGroupByBoxContainerElement(False)

                If groupByBoxContainerElem IsNot Nothing Then
                    ' Measured only after the container element is known to exist, because
                    ' CalculateLabelsSize reads that element without a null check.
                    Dim proposedSize As Size = Me.CalculateLabelsSize(Infragistics.Win.UltraWinGrid.ShowBandLabels.IntermediateBandsOnly)

                    ' Compare with the width of the GroupByBoxContainerElement.
                    '
                    If groupByBoxContainerElem.RectInsideBorders.Width < proposedSize.Width Then
                        Return Infragistics.Win.UltraWinGrid.ShowBandLabels.None
                    End If
                End If

                Return Infragistics.Win.UltraWinGrid.ShowBandLabels.IntermediateBandsOnly
            End If

            Return Me.ShowBandLabels
        End Get
    End Property

#End Region

#Region "GetButtonDefinitions"

    ''' <summary>
    ''' Scans from the last band back to the first and returns the first band that has group-by
    ''' columns, or Nothing. Hidden bands are included in the scan.
    ''' </summary>
    Private ReadOnly Property LastBandWithGroupByColumns As UltraGridBand
        Get
            Dim bands As BandsCollection = Me.Layout.Bands

            For i As Integer = bands.Count - 1 To 0 Step -1
                Dim band As UltraGridBand = bands(i)

                If band.HasGroupBySortColumns Then
                    Return band
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Scans forward from band 0 and returns the first band with group-by columns, or Nothing;
    ''' hidden bands count here too.
    ''' </summary>
    Private ReadOnly Property FirstBandWithGroupByColumns As UltraGridBand
        Get
            Dim bands As BandsCollection = Me.Layout.Bands

            For i As Integer = 0 To bands.Count - 1
                Dim band As UltraGridBand = bands(i)

                If band.HasGroupBySortColumns Then
                    Return band
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Builds the buttons in band index order, skipping hidden bands. Each band adds one button
    ''' per group-by column in sort order, followed by its band label when the mode allows. For
    ''' example, under IntermediateBandsOnly with bands 0, 1 and 2 and group-by columns only in
    ''' band 1, the result is the band 0 label followed by band 1's columns.
    ''' </summary>
    Friend Function GetButtonDefinitions(bandLabels As ShowBandLabels) As GroupByBox.GroupByButtonDefinition()
        Dim buttons As New ArrayList()

        Dim bands As BandsCollection = Me.Layout.Bands

        For j As Integer = 0 To bands.Count - 1
            Dim band As UltraGridBand = bands(j)

            ' skip hidden bands
            '
            If band.HiddenResolved Then
                Continue For
            End If

            Dim i As Integer
            Dim caption As String
            ' first do the GroupBySortColumns
            If band.HasGroupBySortColumns Then
                For i = 0 To band.SortedColumns.Count - 1
                    If band.SortedColumns(i).IsGroupByColumn Then
                        caption = band.SortedColumns(i).Header.Caption

                        ' Line breaks become spaces so each button caption stays on one line.
                        ' CR+LF is replaced first so each pair yields one space instead of
                        ' two. For example, "Order" + CR + LF + "Date" becomes "Order Date".
                        If (caption.IndexOf(ControlChars.Cr) >= 0) OrElse (caption.IndexOf(ControlChars.Lf) >= 0) Then
                            caption = caption.Replace(vbCrLf, " ")
                            caption = caption.Replace(ControlChars.Lf, " "c)
                            caption = caption.Replace(ControlChars.Cr, " "c)
                        End If
                        ' The band argument is Nothing for column buttons; the cleaned-up
                        ' caption is kept as the override so it takes precedence over the raw
                        ' header text.
                        buttons.Add(New GroupByBox.GroupByButtonDefinition(Nothing, band.SortedColumns(i), caption))
                    End If
                Next
            End If

            Dim showBandButtons As Boolean = False
            Dim showBL As ShowBandLabels = bandLabels

            Select Case showBL
                Case Infragistics.Win.UltraWinGrid.ShowBandLabels.All
                    showBandButtons = True
                Case Infragistics.Win.UltraWinGrid.ShowBandLabels.AllWithGroupByColumnsOnly
                    ' Every visible band gets a label as soon as any band, hidden or not, has
                    ' group-by columns; otherwise no band gets one.
                    showBandButtons = If(Me.FirstBandWithGroupByColumns Is Nothing, False, True)
                Case Infragistics.Win.UltraWinGrid.ShowBandLabels.IntermediateBandsOnly
                    Dim lastBandWithGroupByCols As UltraGridBand = Me.LastBandWithGroupByColumns
                    ' Only bands strictly above the last band that has group-by columns get a
                    ' label; that band itself and any below it get none.
                    If (lastBandWithGroupByCols IsNot Nothing) AndAlso band.Index < lastBandWithGroupByCols.Index Then
                        showBandButtons = True
                    Else
                        showBandButtons = False
                    End If
                Case Infragistics.Win.UltraWinGrid.ShowBandLabels.None
                    showBandButtons = False
            End Select

            If showBandButtons Then
                ' Band-label buttons carry the band and its resolved add-button caption, with
                ' no column.
                buttons.Add(New GroupByBox.GroupByButtonDefinition(band, Nothing, band.AddButtonCaptionResolved))
            End If
        Next

        ' ToArray with the element type yields a typed array; with no buttons it is empty
        ' rather than Nothing.
        Return DirectCast(buttons.ToArray(GetType(GroupByButtonDefinition)), GroupByButtonDefinition())
    End Function

    Friend Function GetResolvedButtonDefinitions() As GroupByBox.GroupByButtonDefinition()
        ' The resolved setting may itself measure labels under IntermediateBandsOnly before
        ' this builds the final list.
        Return Me.GetButtonDefinitions(Me.ShowBandLabelsResolved)
    End Function

#End Region

#Region "CalculateLabelsSize"

    ''' <summary>
    ''' Lays buttons out left to right in the same way the box draws them and returns the width
    ''' and height of the whole row. This expects the group-by container element to exist,
    ''' because it is used without a null check.
    ''' </summary>
    Friend Function CalculateLabelsSize(bandLabels As ShowBandLabels) As Size
        Dim promptExtent As Size = Me.PromptSize

        ' first get the height
        '
        Dim groupByBoxContainerElement As UIElement = Me.Layout.GetGroupByBoxContainerElement(False)

        Dim borderThickness As Integer = Me.Layout.GetBorderThickness(groupByBoxContainerElement.BorderStyle)

        ' Only this rectangle's Left, Top (both 0) and Width feed the result; the width is the
        ' container's width minus both borders.
        Dim groupByBoxRect As New Rectangle(0, 0, groupByBoxContainerElement.Rect.Width - (2 * borderThickness),
            Me.Layout.Grid.Height - (2 * borderThickness))

        Dim buttons As GroupByBox.GroupByButtonDefinition() = Nothing

        buttons = Me.GetButtonDefinitions(bandLabels)

        If buttons Is Nothing OrElse buttons.Length <= 0 Then
            ' With nothing to show, the full inner width is reported with the fixed
            ' EmptyLabelHeight of 35.
            Return New Size(groupByBoxRect.Width, GroupByBox.EmptyLabelHeight)
        End If

        ' The rect starts at the padding offset (6,6) with a height of the prompt's height
        ' plus 2. Its width is zeroed next, so the first button begins LabelSpacing past the
        ' padding, at x = 16.
        Dim bandLabelRect As New Rectangle(
            groupByBoxRect.Left + GroupByBox.LabelPadding,
            groupByBoxRect.Top + GroupByBox.LabelPadding,
            2 + promptExtent.Width,
            2 + promptExtent.Height)

        bandLabelRect.Width = 0

        If Me.Style = GroupByBoxStyle.Full Then
            ' In Full style the rect is raised by half its height so the first button, lowered
            ' by the same half below, lands at Top = 6. Each later button then drops by half
            ' the previous button's height, giving a staircase. For example, three 20-pixel
            ' buttons start at 6, 16 and 26. In Inline style every button stays at Top 6.
            bandLabelRect.Y -= bandLabelRect.Height \ 2
        End If

        If buttons IsNot Nothing AndAlso buttons.Length > 0 Then
            For i As Integer = 0 To buttons.Length - 1
                ' get the size of the button so to know what right edge of
                ' the next button should be.
                '
                If buttons(i).Caption Is Nothing Then
                    Continue For
                End If

                Dim tmp As Size = Me.CalculateButtonSize(buttons(i))

                ' Each button's left edge is the previous right edge plus LabelSpacing. For
                ' example, three buttons 60 wide span 16–76, 86–146 and 156–216.
                Dim tmpRect As New Rectangle(
                    bandLabelRect.Right + GroupByBox.LabelSpacing,
                    bandLabelRect.Top + If(Me.Style = GroupByBoxStyle.Full, bandLabelRect.Height \ 2, 0),
                    tmp.Width,
                    tmp.Height)

                bandLabelRect = tmpRect
            Next
        End If

        ' prepare new rect
        Dim newRectSize As Size = Size.Empty
        ' The size runs from the box's left and top edges to the last button's far edges, plus
        ' trailing padding. With the staircase example this gives width 216 + 6 = 222 and
        ' height 46 + 6 = 52; in Inline style with 20-pixel buttons the height is 6 + 20 + 6 =
        ' 32.
        newRectSize.Width = bandLabelRect.Right - groupByBoxRect.Left + GroupByBox.LabelPadding
        newRectSize.Height = bandLabelRect.Bottom - groupByBoxRect.Top + GroupByBox.LabelPadding

        Return newRectSize
    End Function

#End Region

#Region "IdealHeight"

    ''' <summary>
    ''' Returns the ideal height for each band level button given the current font
    ''' </summary>
    Friend ReadOnly Property IdealHeight As Integer
        Get
            ' Uses the resolved band-label setting, so the height follows whatever buttons
            ' would actually be drawn; with no buttons it is 35.
            Return Me.CalculateLabelsSize(Me.ShowBandLabelsResolved).Height
        End Get
    End Property

#End Region

#Region "HiddenResolved"

    ''' <summary>
    ''' Whenever the layout's view-style band is not OutlookGroupBy, the box counts as hidden
    ''' whatever Hidden says; only in that view does Hidden decide.
    ''' </summary>
    Friend ReadOnly Property HiddenResolved As Boolean
        Get
            ' Only call this when the Outlook GroupBy View-Style band is enabled.
            ' 
            If ViewStyleBand.OutlookGroupBy <> Me.Layout.ViewStyleBand Then
                Return True
            End If

            Return Me.Hidden
        End Get
    End Property

#End Region

#Region "ResolveBandLabelAppearance"

    ''' <summary>
    ''' Helper function for resolving the band label appearance.
    ''' </summary>
    ''' <param name="appData">Structure to be filled with the 
    ''' resolved property values.</param>
    Public Sub ResolveBandLabelAppearance(ByRef appData As AppearanceData)
        ' The public overload requests a fixed broad flag set and defers to the two-argument
        ' resolver.
        Me.ResolveBandLabelAppearance(appData, CType(77309411327L, AppearancePropFlags))
    End Sub

    ''' <summary>
    ''' The text is measured with the button's own resolved appearance: the column header's for
    ''' grouped columns, or the band-label chain for band labels. Height is text + 2 + both
    ''' borders. Width has a floor of 50 for columns, which also get 14 extra pixels, and 35 for
    ''' bands. For example, a 40x13 column caption with a border of 1 gives 17 high and max(50,
    ''' 56) = 56 wide.
    ''' </summary>
    Friend Function CalculateButtonSize(button As GroupByBox.GroupByButtonDefinition) As Size
        Dim newSize As Size = Size.Empty

        ' get the appropriate resolved appearance data for the button
        '
        Dim appData As AppearanceData
        appData = New AppearanceData()

        Me.ResolveButtonAppearance(appData, CType(8589934591L, AppearancePropFlags), button)

        Dim text As String = button.Caption

        ' An empty caption is measured with placeholder text so empty buttons still get a
        ' normal text height instead of collapsing.
        If text.Length > 0 Then
            newSize = Me.Layout.GetResolvedPreferredSize(appData, text)
        Else
            newSize = Me.Layout.GetResolvedPreferredSize(appData, "WWWWy")
        End If

        ' Use the border style of the relevant element.
        ' 
        Dim borderThickness As Integer = Me.Layout.GetBorderThickness(If(button.Column IsNot Nothing, Me.ButtonBorderStyleResolved, Me.BandLabelBorderStyleResolved))

        newSize.Height = 2 + newSize.Height + (2 * borderThickness)

        If button.Column IsNot Nothing Then
            ' account for expansion indicator
            newSize.Width = Math.Max(50, 14 + (2 * borderThickness) + newSize.Width)
        Else
            ' Added space to accomodate the space lost due to borders.
            '
            newSize.Width = Math.Max(35, 2 + (2 * borderThickness) + newSize.Width)
        End If

        Dim imgSize As Size = Size.Empty

        Dim imageAppData As AppearanceData = appData
        Dim height As Integer = newSize.Height
        Dim img As Image = Nothing
        ' Pass in the total height.
        ' 
        Me.ResolveImageSize(imageAppData, height, img, imgSize)

        ' A centered image overlaps the text and adds no width, matching the Center case in
        ' the label's layout. Otherwise the image width plus a 2-pixel gap is added; the
        ' example becomes 56 + 2 + 15 = 73.
        If appData.ImageHAlign <> HAlign.Center Then
            newSize.Width += (2 + imgSize.Width)
        End If

        Return newSize
    End Function

    ''' <summary>
    ''' Both outputs are reset first, so callers get Nothing and an empty size when no image
    ''' resolves. The image is fetched through the grid's image list, then scaled proportionally
    ''' to fit height − 2, with the width truncated. For example, a 48x24 image with height 14
    ''' becomes 24x12. A height of 2 or less disables scaling.
    ''' </summary>
    Friend Sub ResolveImageSize(appData As AppearanceData, height As Integer, ByRef img As Image, ByRef imgDisplaySize As Size)
        img = Nothing
        imgDisplaySize = Size.Empty

        ' initially just see how wide the image is so we can adjust the width
        '
        If appData.Image IsNot Nothing Then
            ' When the Image property is set to a string the image list to use is
            ' determined by the object that is used to resolve the appearance.
            '
            img = appData.GetImage(Me.Layout.Grid.ImageList)

            If img IsNot Nothing Then
                imgDisplaySize = img.Size

                If height > 2 AndAlso imgDisplaySize.Height > height - 2 Then
                    imgDisplaySize.Width = CInt(Math.Truncate(imgDisplaySize.Width * (CDbl(height - 2) / CDbl(imgDisplaySize.Height))))
                    imgDisplaySize.Height = height - 2
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column buttons take the column header's appearance and skip the band-label defaults
    ''' entirely; band buttons go through ResolveBandLabelAppearance.
    ''' </summary>
    Friend Sub ResolveButtonAppearance(ByRef appData As AppearanceData, requestedProps As AppearancePropFlags, buttonDefinition As GroupByBox.GroupByButtonDefinition)
        If buttonDefinition.Column IsNot Nothing Then
            buttonDefinition.Column.Header.ResolveAppearance(appData, requestedProps)
            Return
        End If

        Me.ResolveBandLabelAppearance(appData, requestedProps)
    End Sub

    ''' <summary>
    ''' The base class's special-box hook resolves through the prompt appearance chain.
    ''' </summary>
    Friend Overrides Sub ResolveSpecialBoxAppearance(ByRef appData As AppearanceData, requestedProps As AppearancePropFlags)
        Me.ResolvePromptAppearance(appData, requestedProps)
    End Sub

#End Region

#Region "ResolvePromptAppearance"

    ''' <summary>
    ''' Resolves the prompt appearance.
    ''' </summary>
    ''' <param name="appData">Structure to be filled with the
    ''' resolved property values.</param>
    ''' <param name="requestedProps">Identifies the properties to be resolved.</param>
    Public Sub ResolvePromptAppearance(ByRef appData As AppearanceData, requestedProps As AppearancePropFlags)
        ' Merge in the prompt appearance object local settings.
        '
        If Me.HasPromptAppearance Then
            AppearanceData.MergeAppearance(appData, Me.PromptAppearance.Data, requestedProps)
        End If

        ' Initialize the background color to system if not set.
        '
        If (requestedProps And AppearancePropFlags.BackColor) <> 0 Then
            appData.BackColor = SystemColors.Control
        End If

        ' Exclude the properties that were resolved above and resolve the remaining ones
        ' from the appropriate sources.
        '
        requestedProps = requestedProps And CType(-470810626L, AppearancePropFlags)

        Me.ResolveAppearance(appData, requestedProps)
    End Sub

#End Region

#Region "ResolveBandLabelAppearance"

    ''' <summary>
    ''' Resolves the band label appearance.
    ''' </summary>
    ''' <param name="appData">Structure to be filled with the
    ''' resolved property values.</param>
    ''' <param name="requestedProps">Identifies the properties to be resolved.</param>
    Public Sub ResolveBandLabelAppearance(ByRef appData As AppearanceData, requestedProps As AppearancePropFlags)
        ' The request is typed to SpecialBoxBase, and its AllowedProps limits which local
        ' settings are merged from the band-label appearance.
        Dim request As New AppearanceRequest(GetType(SpecialBoxBase), requestedProps)

        ' Merge in the band label appearance object local settings
        '
        If Me._bandLabelAppHolder IsNot Nothing Then
            ' The holder already exists here, so reading BandLabelAppearance does not
            ' allocate; it only rebinds the holder to the layout's collection.
            AppearanceData.MergeAppearance(appData, Me.BandLabelAppearance.Data, request.AllowedProps)
        End If

        ' Initialize the default foreground color to system if not set.
        '
        If (requestedProps And AppearancePropFlags.ForeColor) <> 0 AndAlso
            Not appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor) Then
            ' Each default below applies only when the caller requested that property and
            ' neither the local appearance nor the caller has already set it.
            appData.ForeColor = SystemColors.ControlText
        End If

        ' Initialize the default border color to system if not set.
        '
        If (requestedProps And AppearancePropFlags.BorderColor) <> 0 AndAlso
            Not appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor) Then
            appData.BorderColor = SystemColors.Control
        End If

        ' Initialize the default image alignment to left if not set.
        '
        If (requestedProps And AppearancePropFlags.ImageHAlign) <> 0 AndAlso
            Not appData.HasPropertyBeenSet(AppearancePropFlags.ImageHAlign) Then
            appData.ImageHAlign = HAlign.Left
        End If

        ' Initialize the text vertical alignment to Middle if not set.
        '
        If (requestedProps And AppearancePropFlags.TextVAlign) <> 0 AndAlso
            Not appData.HasPropertyBeenSet(AppearancePropFlags.TextVAlign) Then
            appData.TextVAlign = VAlign.Middle
        End If

        ' Initialize the text vertical alignment to Middle if not set.
        '
        If (requestedProps And AppearancePropFlags.TextVAlign) <> 0 AndAlso
            Not appData.HasPropertyBeenSet(AppearancePropFlags.TextVAlign) Then
            appData.TextVAlign = VAlign.Middle
        End If

        ' Initialize the text horizontal alignment to Center if not set.
        '
        If (requestedProps And AppearancePropFlags.TextHAlign) <> 0 AndAlso
            Not appData.HasPropertyBeenSet(AppearancePropFlags.TextHAlign) Then
            appData.TextHAlign = HAlign.Center
        End If

        ' Initialize the ImageBackgroundStyle if not set.
        '
        If (requestedProps And AppearancePropFlags.ImageBackgroundStyle) <> 0 AndAlso
            Not appData.HasPropertyBeenSet(AppearancePropFlags.ImageBackgroundStyle) Then
            appData.ImageBackgroundStyle = CType(1, ImageBackgroundStyle)
        End If

        ' Only the bits in this fixed mask remain allowed for the band-derived defaults; the
        ' label element's InitAppearance clears the same bits afterwards.
        request.AllowedProps = request.AllowedProps And CType(65011720L, AppearancePropFlags)

        ' now resolve the appearance from appropriate sources and take care of the remaining 
        ' unresolved properties.
        '            
        Me.Layout.MergeDefaultsFromBands(appData, request)
    End Sub

#End Region

#Region "ShouldSerializeBandLabelAppearance / ResetBandLabelAppearance"
    ''' <summary>
    ''' Returns true if the <see cref="BandLabelAppearance"/> property's value has changed from its default state or if the properties in its <see cref="AppearanceBase"/>
    ''' object need to be serialized because they have non-default values.
    ''' </summary>
    ''' <returns>True or false, depending on whether the property should be serialized.</returns>
    Public Function ShouldSerializeBandLabelAppearance() As Boolean
        ' HasBandLabelAppearance is checked first, so this check never allocates a holder.
        Return Me.HasBandLabelAppearance AndAlso Me._bandLabelAppHolder.ShouldSerialize()
    End Function

    ''' <summary>
    ''' Resets the <see cref="BandLabelAppearance"/> property to its default state.
    ''' </summary>
    Public Sub ResetBandLabelAppearance()
        If Me._bandLabelAppHolder IsNot Nothing Then
            ' Clears the appearance but keeps the holder and its subscription for reuse.
            Me._bandLabelAppHolder.Reset()
        End If
    End Sub
#End Region

#Region "Base class overrides"

    ''' <summary>
    ''' Overridden. Releases all resources used by the GroupByBox.
    ''' </summary>
    Protected Overrides Sub OnDispose()
        ' release appearance object(s)
        If Me._bandLabelAppHolder IsNot Nothing Then
            ' The handler is removed before the holder is dropped, so later appearance changes
            ' no longer raise into this box.
            RemoveHandler Me._bandLabelAppHolder.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            Me._bandLabelAppHolder.Reset()
            Me._bandLabelAppHolder = Nothing
        End If

        If Me._promptAppHolder IsNot Nothing Then
            RemoveHandler Me._promptAppHolder.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            Me._promptAppHolder.Reset()
            Me._promptAppHolder = Nothing
        End If

        MyBase.OnDispose()
    End Sub

#End Region

#Region "BandLabelBorderStyle"

    ''' <summary>
    ''' A Default setting maps to a fixed border style; any explicit value is returned
    ''' unchanged.
    ''' </summary>
    Friend ReadOnly Property BandLabelBorderStyleResolved As UIElementBorderStyle
        Get
            If Me.BandLabelBorderStyle = UIElementBorderStyle.Default Then
                Return CType(4, UIElementBorderStyle)
            End If

            Return Me.BandLabelBorderStyle
        End Get
    End Property

    ''' <summary>
    ''' Returns or sets a value indicating how the border for the BandLabels (usually the band names) in the GroupByBox will appear.
    ''' </summary>
    ''' <value>one of the Infragistics.Win.UIElementBorderStyle enums that determines the appearance of the borders</value>
    ''' <remarks>
    ''' <p class="body">An enumerated value that determines how the border for the band labels in the GroupByBox will be drawn. This may be set to one of the Infragistics.Win.UIElementBorderStyle enums.</p>
    ''' </remarks>
    ''' <seealso cref="ButtonBorderStyle"/>
    <LocalizedDescription("LD_ButtonDefinition_P_BandLabelBorderStyle")>
    <LocalizedCategory("LC_Display")>
    Public Property BandLabelBorderStyle As UIElementBorderStyle
        Get
            Return Me._bandLabelBorderStyle
        End Get
        Set(value As UIElementBorderStyle)
            ' Assigning the current value returns before validation, so no notification fires.
            ' A value outside the enum's defined members throws ArgumentException without
            ' changing the field.
            If Me._bandLabelBorderStyle = value Then
                Return
            End If

            If Not [Enum].IsDefined(GetType(UIElementBorderStyle), value) Then
                Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_143"))
            End If

            Me._bandLabelBorderStyle = value

            MyBase.NotifyPropChange(PropertyIds.BandLabelBorderStyle, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Returns true if the property's value has changed from its default state. 
    ''' </summary>
    ''' <returns>True or false, depending on whether the property should be serialized.</returns>
    Public Function ShouldSerializeBandLabelBorderStyle() As Boolean
        Return (UIElementBorderStyle.Default <> Me.BandLabelBorderStyle)
    End Function

    ''' <summary>
    ''' Resets the property to its default state.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">This method resets the <see cref="BandLabelBorderStyle"/> back to its default state.</p>
    ''' </remarks>
    Public Sub ResetBandLabelBorderStyle()
        ' Going through the setter means a real change raises a BandLabelBorderStyle
        ' notification.
        Me.BandLabelBorderStyle = UIElementBorderStyle.Default
    End Sub

#End Region

#Region "ShouldSerialize / ResetStyle"

    ''' <summary>
    '''  Returns true if the <see cref="Style"/> property's value has changed from its default state.
    ''' </summary>
    ''' <returns>True or false, depending on whether the property should be serialized.</returns>
    Public Function ShouldSerializeStyle() As Boolean
        Return GroupByBoxStyle.Full <> Me.Style
    End Function

    ''' <summary>
    ''' Resets the property to its default state.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">This method resets the Style property to its default state which is Full.</p>
    ''' </remarks>
    Public Sub ResetStyle()
        ' Uses the setter, so a change is validated and announced as a GroupByBoxStyle change.
        Me.Style = GroupByBoxStyle.Full
    End Sub

#End Region

#Region "ShowBandLabels"

    ''' <summary>
    ''' Determines whether band labels are displayed.
    ''' </summary>
    ''' <value>A <see cref="ShowBandLabels"/> enum defining whether band labels are displayed.</value>
    ''' <remarks>
    ''' <p class="body">Setting the ShowBandLabels property determines whether individual band labels are visible.</p>
    ''' </remarks>
    <LocalizedDescription("LD_ButtonDefinition_P_ShowBandLabels")>
    <LocalizedCategory("LC_Display")>
    Public Property ShowBandLabels As ShowBandLabels
        Get
            Return Me._showBandLabels
        End Get

        Set(value As ShowBandLabels)
            ' An unchanged value returns early; an undefined value throws before anything is
            ' stored. This requires a layout, because Layout is used without a null check
            ' below.
            If Me._showBandLabels = value Then
                Return
            End If

            If Not [Enum].IsDefined(GetType(ShowBandLabels), value) Then
                Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_144"))
            End If

            Me._showBandLabels = value

            ' Set the group by columns dirty flag so all the elements get recreated.
            '
            Me.Layout.BumpGrayChangeNumber()

            ' The change number is bumped before the notification so listeners reacting to the
            ' change see the group-by elements marked for rebuilding.
            MyBase.NotifyPropChange(PropertyIds.ShowBandLabels, Nothing)
        End Set
    End Property

#End Region

#Region "Style"

    ''' <summary>
    ''' Returns or sets a value indicating the style of the GroupByBox.
    ''' </summary>
    ''' <value>	An enumerator, 
    ''' <see cref="Infragistics.Win.UltraWinGrid.GroupByBoxStyle">GroupByBoxStyle</see> value, that determines whether 
    ''' the <see cref="Infragistics.Win.UltraWinGrid.GroupByBox">GroupByBox</see> will have a prompt and the band 
    ''' <see cref="Infragistics.Win.UltraWinGrid.GroupByButtonUIElement">buttons</see>.</value>
    ''' <remarks>
    ''' <p class="body">If you set the Style property to <b>Inline</b> you will see that the prompt and the band buttons
    ''' will be displayed in the group by hierarchy and will no longer be visible within the prompt/band area.</p>
    ''' </remarks>
    <LocalizedDescription("LD_ButtonDefinition_P_Style")>
    <LocalizedCategory("LC_Display")>
    Public Property Style As GroupByBoxStyle
        Get
            Return Me._style
        End Get
        Set(value As GroupByBoxStyle)
            ' Validation and notification happen only for a different value. An undefined
            ' value throws InvalidEnumArgumentException carrying the raw number and the enum
            ' type, and leaves _style unchanged.
            If Me._style <> value Then
                If Not [Enum].IsDefined(GetType(GroupByBoxStyle), value) Then
                    Throw New InvalidEnumArgumentException(
                        Infragistics.Shared.SR.GetString("LE_ArgumentException_330"),
                        CInt(value),
                        GetType(GroupByBoxStyle))
                End If

                Me._style = value

                MyBase.NotifyPropChange(PropertyIds.GroupByBoxStyle, Nothing)
            End If

            Me._style = value
        End Set
    End Property

    ''' <summary>
    ''' Retrieves a <see cref="UIElement"/> representing the GroupByBox.
    ''' </summary>
    Friend ReadOnly Property UIElement As UIElement
        Get
            ' The container element is looked up without being created, then searched for a
            ' GroupByBoxUIElement with this box passed as context. The container must already
            ' exist, since it is not checked for Nothing.
            Dim container As UIElement = Me.Layout.GetGroupByBoxContainerElement(False)

            ' return the first element of type GroupByBoxUIElement
            '
            Return container.GetDescendant(GetType(GroupByBoxUIElement), Me)
        End Get
    End Property

    ''' <summary>
    '''  Returns true if the <see cref="ShowBandLabels"/> property's value has changed from its default state.
    ''' </summary>
    ''' <returns>True or false, depending on whether the property should be serialized.</returns>
    Public Function ShouldSerializeShowBandLabels() As Boolean
        Return (Infragistics.Win.UltraWinGrid.ShowBandLabels.Default <> Me._showBandLabels)
    End Function

    ''' <summary>
    ''' Resets the property to its default state.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">This method resets the <see cref="ShowBandLabels"/> property to its default state which is Default.</p>
    ''' </remarks>
    Public Sub ResetShowBandLabels()
        ' The setter bumps the layout's change number when the value actually changes, so
        ' resetting a non-default value rebuilds the group-by elements.
        Me.ShowBandLabels = Infragistics.Win.UltraWinGrid.ShowBandLabels.Default
    End Sub
#End Region

#Region "ButtonBorderStyle"

    ''' <summary>
    ''' Returns or sets a value indicating how the border will appear.
    ''' </summary>
    ''' <value>one of the Infragistics.Win.UIElementBorderStyle enums that determines the appearance of the borders</value>
    ''' <remarks>
    ''' <p class="body">An enumerated value that determines how the border of the GroupByBox's buttons will be drawn. This may be set to one of the Infragistics.Win.UIElementBorderStyle enums.</p>
    ''' </remarks>
    ''' <seealso cref="BandLabelBorderStyle"/>
    <LocalizedDescription("LD_ButtonDefinition_P_ButtonBorderStyle")>
    <LocalizedCategory("LC_Display")>
    Public Property ButtonBorderStyle As UIElementBorderStyle
        Get
            Return Me._buttonBorderStyle
        End Get
        Set(value As UIElementBorderStyle)
            ' Only a changed value is validated and stored. The notification uses the general
            ' BorderStyle id rather than an id specific to the buttons.
            If value <> Me._buttonBorderStyle Then
                If Not [Enum].IsDefined(GetType(UIElementBorderStyle), value) Then
                    Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_163"))
                End If

                Me._buttonBorderStyle = value

                MyBase.NotifyPropChange(PropertyIds.BorderStyle, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns true if the property's value has changed from its default state. 
    ''' </summary>
    ''' <returns>True or false, depending on whether the property should be serialized.</returns>
    Public Function ShouldSerializeButtonBorderStyle() As Boolean
        Return (Me._buttonBorderStyle <> UIElementBorderStyle.Default)
    End Function

    ''' <summary>
    ''' Resets the property to its default state.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">This method resets the ButtonBorderStyle property to its default state.</p>
    ''' </remarks>
    Public Sub ResetButtonBorderStyle()
        ' Uses the setter, so a change raises the BorderStyle notification.
        Me.ButtonBorderStyle = UIElementBorderStyle.Default
    End Sub

    ''' <summary>
    ''' Any explicit button style wins; Default maps to a fixed style used for grouped-column
    ''' buttons, which differs from the band-label default.
    ''' </summary>
    Friend ReadOnly Property ButtonBorderStyleResolved As UIElementBorderStyle
        Get
            If Me.ButtonBorderStyle <> UIElementBorderStyle.Default Then
                Return Me.ButtonBorderStyle
            End If
            Return CType(6, UIElementBorderStyle)
        End Get
    End Property

#End Region

#Region "GetObjectData"
    ''' <summary>
    ''' Populates a SerializationInfo with the data needed to serialize the target object.
    ''' </summary>
    ''' <param name="info">The SerializationInfo to populate with data.</param>
    ''' <param name="context">The destination (see StreamingContext) for this serialization</param>
    Private Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
        ' The fixed assembly name is what deserialization uses to find this type. Base
        ' properties are written first, then each non-default value of this box under a name
        ' that the deserialization constructor's Case labels must match exactly.
        info.AssemblyName = "Infragistics.Win.UltraWinGrid"

        Me.SerializeProperties(info, context)

        If Me.ShouldSerializeBandLabelAppearance() Then
            ' The holder is serialized rather than the appearance itself, which keeps its link
            ' to the layout's appearance collection.
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "BandLabelAppearance", Me._bandLabelAppHolder)
        End If

        If Me.ShouldSerializePromptAppearance() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "PromptAppearance", Me._promptAppHolder)
        End If

        If Me.ShouldSerializeBandLabelBorderStyle() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "BandLabelBorderStyle", Me._bandLabelBorderStyle)
        End If

        If Me.ShouldSerializeShowBandLabels() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ShowBandLabels", Me._showBandLabels)
        End If

        If Me.ShouldSerializeButtonBorderStyle() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ButtonBorderStyle", Me.ButtonBorderStyle)
        End If

        If Me.ShouldSerializeStyle() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Style", Me.Style)
        End If
    End Sub

#End Region

#Region "Constructor (Deserialization)"
    ''' <summary>
    ''' Constructor used during deserialization.
    ''' </summary>
    ''' <param name="info">The SerializationInfo object.</param>
    ''' <param name="context">The StreamingContext object.</param>
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        ' The base class restores its shared properties; every entry is then checked by name,
        ' and unknown names are ignored. Each enum read falls back to the field's current
        ' value. Entries that are absent leave fields at their initializers, such as Full for
        ' _style, or Nothing for the holders.
        MyBase.New(info, context)

        ' Iterate through all serialized members
        '
        Dim entry As SerializationEntry
        ' Entries are visited in stored order; a repeated name would overwrite the earlier
        ' value.
        Dim enumerator As SerializationInfoEnumerator = info.GetEnumerator()

        While enumerator.MoveNext()
            entry = enumerator.Current

            Select Case entry.Name
                Case "BandLabelAppearance"
                    Me._bandLabelAppHolder = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(AppearanceHolder), Nothing), AppearanceHolder)
                Case "PromptAppearance"
                    Me._promptAppHolder = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(AppearanceHolder), Nothing), AppearanceHolder)
                Case "BandLabelBorderStyle"
                    Me._bandLabelBorderStyle = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me._bandLabelBorderStyle), UIElementBorderStyle)
                Case "ShowBandLabels"
                    Me._showBandLabels = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(ShowBandLabels), Me._showBandLabels), ShowBandLabels)
                Case "ButtonBorderStyle"
                    Me._buttonBorderStyle = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me._buttonBorderStyle), UIElementBorderStyle)
                Case "Style"
                    Me._style = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(GroupByBoxStyle), Me._style), GroupByBoxStyle)
            End Select
        End While
    End Sub

#End Region

#Region "UpdateAppearanceCollection"

    ''' <summary>
    ''' Without a layout nothing is rebound and the base is not called. Otherwise the band-label
    ''' holder is pointed at the layout's current Appearances before the base updates its own
    ''' holders.
    ''' </summary>
    Friend Overrides Sub UpdateAppearanceCollection()
        If Me.Layout IsNot Nothing Then
            If Me._bandLabelAppHolder IsNot Nothing Then
                Me._bandLabelAppHolder.Collection = Me.Layout.Appearances
            End If

            MyBase.UpdateAppearanceCollection()
        End If
    End Sub

#End Region
End Class

''' <summary>
''' Supplies the prompt text to a dependent text element by reading it from the box that owns
''' the group-by element, each time text is requested.
''' </summary>
Friend Class GroupByBoxPromptProvider
    Inherits TextProviderBase

    Private groupByBoxElement As GroupByBoxUIElement = Nothing

    Friend Sub New(groupByBoxElement As GroupByBoxUIElement)
        MyBase.New(groupByBoxElement)
        ' The element is stored for the GroupByBox lookup below.
        Me.groupByBoxElement = groupByBoxElement
    End Sub

    Private ReadOnly Property GroupByBox As GroupByBox
        Get
            ' Without an element there is no box to read from, and GetText falls back to an
            ' empty prompt.
            If Me.groupByBoxElement Is Nothing Then
                Return Nothing
            End If

            Return Me.groupByBoxElement.GroupByBox
        End Get
    End Property

    ''' <summary>
    ''' The element argument is ignored; the prompt is read from the box on every call, so a
    ''' changed Prompt shows the next time the text is fetched.
    ''' </summary>
    Public Overrides Function GetText(element As DependentTextUIElement) As String
        If Me.GroupByBox Is Nothing Then
            Return String.Empty
        End If

        Return Me.GroupByBox.Prompt
    End Function
End Class
