/*
 * Edits a single decimal value through an embedded text box and a drop-down calculator supplied by
 * an UltraCalculatorDropDown control. The number lives in one decimal field. The Value setter
 * converts incoming objects into that field and raises a change event only when the number
 * differs. The OK handler, Enter, the equals key, F4 and DisplayValue all write through that
 * setter. Entering edit mode parents the text box to the edited element's control and fills it
 * from the element's display value. Dropping down commits the text, replays it into the calculator
 * and parks the text box off-screen; closing up restores and focuses it.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Security.Permissions;
using Infragistics.Shared;
namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
    /// <summary>
    /// Embeddable editor class for the UltraCalculatorDropDown control.
    /// </summary>
    public class CalcDropDownEditor : Infragistics.Win.EmbeddableEditorBase, Infragistics.Win.IEmbeddableTextBoxListener
    {
        /// <summary>
        /// Supplies the calculator host, drop-down style and close-up settings. It is read only
        /// through the UltraCalculatorDropDown property, which throws outside edit mode or when
        /// this field is null.
        /// </summary>
        private UltraCalculatorDropDown control = null;

        /// <summary>
        /// Initializes a new <see cref="CalcDropDownEditor"/>
        /// </summary>
        /// <param name="defaultOwner"><see cref="Infragistics.Win.EmbeddableEditorOwnerBase"/>Editor infrastructure owner object</param>
		/// <param name="control"><see cref="UltraCalculatorDropDown"/>The control associated with the editor.</param>
        public CalcDropDownEditor(Infragistics.Win.EmbeddableEditorOwnerBase defaultOwner, UltraCalculatorDropDown control) : base (defaultOwner)
        {
			this.control = control;
        }

        /// <summary>
        /// Initializes a new <see cref="CalcDropDownEditor"/>
        /// </summary>
		/// <param name="control"><see cref="UltraCalculatorDropDown"/>The control associated with the editor.</param>
        public CalcDropDownEditor(UltraCalculatorDropDown control)
        {
			this.control = control;
        }

		/// <summary>
		/// Can be overridden to validate or perform other actions before ending edit mode.
		/// </summary>
		protected override void OnBeforeExitEditMode(ref bool cancel, bool forceExit, bool applyChanges)
		{

			// When the exit is already being cancelled, nothing is committed and the base handler
			// still runs.
			if (!cancel)
			{

				// While closed, the text box holds what the user typed, so its text is converted
				// through the Value setter. Unparseable text other than an empty string leaves the
				// previous number in place.
				if (!this.IsDroppedDown)
				{
					this.Value = this.TextBox.Text;
				}
				else
				{
					// While dropped down, the stored decimal is passed back through the setter.
					// DisplayValue returns that same field, so the number is unchanged and no
					// change event is raised.
					this.Value = this.DisplayValue;
				}
				// Marks the element's children for re-layout so the committed value is drawn.
				this.ElementBeingEdited.DirtyChildElements();
			}

			// The base call comes after the commit, so the value is already set when base exit
			// processing runs.
			base.OnBeforeExitEditMode(ref cancel, forceExit, applyChanges);
		}
        /// <summary>
        /// Raised when a key is depressed and the owner has focus.
        /// </summary>
        /// <param name="sender">Object that sent the event.</param>
        /// <param name="e"><HelpLink DocId="WinTypes.KeyEventArgs">KeyEventArgs</HelpLink> that contains the event data.</param>
        protected override void OnOwnerKeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
			// simulate the drop down editors behaviors when using the key board
            if (this.IsDroppedDown)
            {
				// if they pressed enter or the equals key
                if ((e.KeyData == Keys.Enter || e.KeyData == Keys.Oemplus) )
                {
                    // allow the enter key to be passed to the calulator
                    this.UltraCalculatorDropDown.CalcDropDownHost.UltraCalculator.ResetDisplayValue( e.KeyData  );

                    // close up the editor only when the control is set to close up on equals
                    if (this.UltraCalculatorDropDown.AutoCloseUpOnEquals)
                    {
                        // The flag is set before the value is assigned and the editor closes, so
                        // close-up handling sees an accepted result.
                        this.ClosedThruOkPress = true;
                        // The calculator's current display becomes the editor value. Through the
                        // setter, a change event fires only if the number differs.
                        this.Value = this.CalcDropDownHost.UltraCalculator.DisplayValue;
                        this.CloseUp();
                    }
                }
                else if (e.KeyData == Keys.F4)
                {
                    
                    // F4 while open accepts the calculator's result the same way as Enter or
                    // equals with auto close-up, regardless of AutoCloseUpOnEquals.
                    this.ClosedThruOkPress = true;
                    this.Value = this.CalcDropDownHost.UltraCalculator.DisplayValue;
                    this.CloseUp();
                   
                }
                else if (e.KeyData == Keys.Escape)
                {
                    // if they pressed esc key, close the dropdown
                    this.CloseUp();
                }
                else
                {
                    // Any other key goes straight to the calculator, so typing digits while
                    // dropped down updates its display.
                    this.UltraCalculatorDropDown.CalcDropDownHost.UltraCalculator.ResetDisplayValue(e.KeyData);
                }
            }
            else if (e.KeyData == Keys.F4)
            {
                // F4 while closed opens the drop down through the element. If the element being
                // edited is of another type, the cast yields null and nothing happens.
                EmbeddableCalcDropDownUIElement elem = this.ElementBeingEdited as EmbeddableCalcDropDownUIElement;
                if (elem != null)
                {
                    
                    elem.ToggleDropDown( );
                }
            }
			// The base handler runs for every key, after the drop-down handling above.
			base.OnOwnerKeyDown (sender, e);
        }

        /// <summary>
        /// Can be overridden to perform actions after ending edit mode.
        /// </summary>
        protected override void OnAfterExitEditMode()
        {
			// Detaching and hiding the text box on exit leaves no stray control on the host.
			// OnAfterEnterEditMode re-parents it on the next entry.
			this.TextBox.Parent = null;
            this.TextBox.Visible = false;

            base.OnAfterExitEditMode ();
        }

        /// <summary>
        /// Can be overridden to perform actions after entering edit mode.
        /// </summary>
        protected override void OnAfterEnterEditMode()
        {
			// In design mode the text box is neither parented nor filled, but the base handler
			// still runs.
			if (!this.ElementBeingEdited.Owner.DesignMode)
			{
				this.TextBox.Parent = this.ElementBeingEdited.Control;
		
				EmbeddableTextBox textBox = this.TextBox;

				// The text box is initialized against the edited element before its text is set.
				textBox.Initialize(this.ElementBeingEdited);
				textBox.AutoSize = true;
                // The field is assigned directly rather than through Value, so entering edit mode
                // never raises a value-changed event.
                this.decimalValue = ((EmbeddableCalcDropDownUIElement)this.ElementBeingEdited).GetDisplayValue_DoNotUse(true );
	        
                // decimal.ToString uses the current culture, so 12.5 shows as "12.5" or "12,5"
                // depending on the culture.
                textBox.Text = this.decimalValue.ToString();
			}

            base.OnAfterEnterEditMode ();
        }

        /// <summary>
        /// Returns true if the passed in type can be edited (assigned to the ValueProperty).
        /// </summary>
        /// <param name="type"><see cref="System.Type"/> to check if editable.</param>
        /// <returns>True if the type can be edited by the editor.</returns>
        public override bool CanEditType(System.Type type)
        {
            // A null type is rejected.
            if (type != null)
            {
                // The six listed types are accepted at once. Any other type is accepted only if
                // its TypeConverter reports it can convert to decimal.
                if (typeof(decimal) == type || typeof(int) == type || 
                    typeof(long) == type || typeof(float) == type ||
                    typeof(double) == type || typeof(string) == type )
                    return true;

                TypeConverter converter = TypeDescriptor.GetConverter(type);
                if ( converter != null && 
                     converter.CanConvertTo( typeof(decimal) ) )
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Returns true if the editor can recieve input focus.
        /// </summary>
        public override bool CanFocus
        {
            // Always false, whether or not the editor is in edit mode; Focus and Focused work
            // through the text box.
            get{return false;}
        }

        /// <summary>
        /// Returns true if the editor can render the passed in value type.
        /// </summary>
        /// <param name="type">Data type to check</param>
        /// <returns>True if the editor can render this type</returns>
        public override bool CanRenderType(System.Type type)
        {
            if (type != null)
            {
                // Uses the same acceptance rule as CanEditType, so every editable type is also
                // renderable.
                if (typeof(decimal) == type || typeof(int) == type || 
                    typeof(long) == type || typeof(float) == type ||
                    typeof(double) == type || typeof(string) == type )
                    return true;

                TypeConverter converter = TypeDescriptor.GetConverter(type);
                if ( converter != null && 
                    converter.CanConvertTo( typeof(decimal) ) )
                    return true;
            }

            return false;
        }

		/// <summary>
		/// Attempts to set the focus to the editor. 
		/// </summary>
		/// <returns>True if the editor could receive input focus</returns>
        public override bool Focus()
        {
			// Outside edit mode the text box is not parented to the host, so focus is refused
			// rather than attempted.
			if (!this.IsInEditMode)
				return false;

			return this.TextBox.Focus();
        }

		/// <summary>
		/// Returns true if the editor's child TextBox has input focus.
		/// </summary>
		public override bool Focused
		{
			get
			{
				// The answer reflects only the text box, so focus inside the calculator drop down
				// reports false here.
				if (!this.IsInEditMode)
					return false;

				return this.TextBox.Focused;
			}
		}

		/// <summary>
		/// Returns the type of EmbeddableUIElementBase	created by the editor.
		/// </summary>
		/// <returns>Returns the type of EmbeddableUIElementBase	created by the editor.</returns>
        public override System.Type GetEmbeddableElementType()
        {
            // Must match the element type that GetEmbeddableElement creates and reuses.
            return typeof(EmbeddableCalcDropDownUIElement);
        }

		/// <summary>
		/// Returns an <see cref="Infragistics.Win.EmbeddableUIElementBase"/> for the specified owner context
		/// </summary>
		/// <param name="parentElement">The parent <see cref="Infragistics.Win.UIElement"/></param>
		/// <param name="owner">The owner whose context the element relates to.</param>
		/// <param name="ownerContext">The operational context the element is for. Within that context, the element is associated with a particular value</param>
		/// <param name="includeEditElements">True to include the 'spin' and 'browse' buttons</param>
		/// <param name="reserveSpaceForEditElements">True to reserve space for the 'spin' and 'browse' buttons</param>
		/// <param name="drawOuterBorders">True to draw the outer borders</param>
		/// <param name="isToolTip">True to indicate that the element is for tooltip display</param>
		/// <param name="previousElement">The previous <see cref="Infragistics.Win.EmbeddableUIElementBase"/>, if available</param>
		public override Infragistics.Win.EmbeddableUIElementBase GetEmbeddableElement(Infragistics.Win.UIElement parentElement,
																					  Infragistics.Win.EmbeddableEditorOwnerBase owner,
																					  object ownerContext,
																					  bool includeEditElements,
																					  bool reserveSpaceForEditElements,
																					  bool drawOuterBorders, 
																					  bool isToolTip, 
																					  EmbeddableUIElementBase previousElement)
		{
			// A previous element is reused only when its exact runtime type matches; the GetType
			// comparison excludes subclasses.
			EmbeddableCalcDropDownUIElement prevElement = null;
			// Three cases follow. The element currently being edited is returned untouched, so its
			// edit state is not reset. A matching element under the same parent is re-initialized
			// with the new owner and context. Anything else gets a fresh element.
			if (previousElement != null && previousElement.GetType() == typeof(EmbeddableCalcDropDownUIElement))
				prevElement = previousElement as EmbeddableCalcDropDownUIElement;

			// if the previous element is the element being edited, return the element being edited
			if ( previousElement != null && this.ElementBeingEdited == previousElement)
				return previousElement as EmbeddableCalcDropDownUIElement;
			else if ( prevElement != null && prevElement.Parent == parentElement )
			{
				// Re-initialization keeps the existing element instance, so the host's element
				// tree is not rebuilt.
				previousElement.Initialize( owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip);
				return previousElement as EmbeddableCalcDropDownUIElement;
			}else 
				return new EmbeddableCalcDropDownUIElement(parentElement, owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip);
		
		}

		/// <summary>
		/// Returns the size of the editor
		/// </summary>
		/// <param name="owner">Editor owner</param>
		/// <param name="ownerContext">Owner context value</param>
		/// <param name="valueOnly">Only show the value portion of the editor</param>
		/// <param name="full">True to return full text size</param>
		/// <param name="includeBorders">True to include padding and border sizes</param>
		/// <returns>Returns the size of the editor</returns>
		public override System.Drawing.Size GetSize ( EmbeddableEditorOwnerBase owner, object ownerContext, bool valueOnly, bool full, bool includeBorders)
		{
			// Returns a zero size for every owner and flag combination.
			return new System.Drawing.Size(0,0);
		}


		/// <summary>
		/// Gets a value indicating if the input key should be processed by the control or should be processed by the owner.
		/// </summary>
		/// <param name="keyData">The <see cref="System.Windows.Forms.Keys"/> value for the pressed key</param>
		/// <returns>True if the input key should be directly processed by the editor or False if the parent should attempt to process the key.</returns>
		/// <remarks>
		/// <para class="body">If an embeddable editors live within an 'editing context' (e.g. they live within ultragrid cells) the owning control will need to know if keypressed shoudl be processed directly by the editor or should be processed by the owning control. The IsInputKey method allows the owning control to determine this. In simple cases (like the numeric editor) the IsInputKey method would examine the passed in value to determine if the key is valid for the editor. More complex editors (like DateTimeEditors) might examine if the key is part of the mask displayed in the editor. </para>
		/// </remarks>
		public override bool IsInputKey(Keys keyData)
		{
			// Keys are claimed only while editing and only when the calculator maps them to an
			// action. All other keys are left for the owning control.
			return this.IsInEditMode && this.CalcDropDownHost.UltraCalculator.IsKeyMappedToAction(keyData);
		}

		/// <summary>
		/// Returns true if the editor contains a valid value.
		/// </summary>
		/// <exception cref="System.NotSupportedException">Cannot access the IsValid property of a UltraCalculatorDropDown UI Element if it is not in edit mode</exception>
        public override bool IsValid
        {
			get
			{
				// Outside edit mode this throws. Inside edit mode it always reports true, because
				// the setter never stores an invalid number.
				if (!this.IsInEditMode)
					throw new NotSupportedException (SR.GetString("LE_V2_Exception_1"));
				
				return true;
			}
        }

        /// <summary>
        /// Gives other classes in the assembly the raw stored number, without the edit-mode check
        /// or data-type conversion that Value applies.
        /// </summary>
        internal decimal DecimalValue
        {
            get { return this.decimalValue; }
        }

        /// <summary>
        /// Gets or sets the data value assigned to the editor.
        /// </summary>
        /// <remarks>
        /// <p class="body">This property is used to get or set the value that the editor will edit</p>
        /// </remarks>
        /// <exception cref="System.NotSupportedException">Cannot access the Value property of a UltraCalculatorDropDown UI Element if it is not in edit mode</exception>
        [Bindable(true)]
        public override object Value
        {
            get
			{
                if (!this.IsInEditMode)
                    throw new NotSupportedException(SR.GetString("LE_V2_Exception_1"));

                // The stored decimal is converted to the owner's data type for the element being
                // edited.
                return this.ValueToDataValue(this.decimalValue, this.ElementBeingEdited);
			}
            set
            {
                // The old number is captured so a change event is raised only for a real change.
                decimal oldDecimal = this.decimalValue;
                if (!this.IsInEditMode)
                    throw new NotSupportedException(SR.GetString("LE_V2_Exception_1"));

                // A DBNull value is stored as zero.
                if (value == System.DBNull.Value)
                {
                    this.decimalValue = 0;
                }
                else
                {
                    try
                    {
                        // Convert.ToDecimal accepts numeric types and parseable strings; for
                        // example, "12.5" becomes 12.5 and null becomes 0.
                        this.decimalValue = Convert.ToDecimal(value);
                    }
                    catch
                    {
                        // If conversion throws, an empty string becomes zero. Any other
                        // unconvertible value, such as "abc", keeps the previous number.
                        try
                        {
                            if (value.ToString() == string.Empty)
                                this.decimalValue = 0;
                        }
                        catch
                        {
                        }
                    }
                }

                // Assigning the same number twice raises no event. Only the first change from, for
                // example, 0 to 5 is reported.
                if (oldDecimal != this.decimalValue)
                    this.RaiseValueChangedEvent();
            }
        }
        /// <summary>
        /// Gets the text that is currently in the editor control.
        /// </summary>
        public override string CurrentEditText
        {
            // Always returns an empty string; the live text is in the text box.
            get{return "";}
        }

        /// <summary>
        /// Indicates the behavior when a new dropdown sequence is initiated.
        /// </summary>
        /// <remarks>
        /// <para class="body"><b>KeepCurrentValue</b>: The calculator will display it's value whenever the dropdown is opened.</para>
        /// <para class="body"><b>StartOnSequence</b>: The calculator will display a zero value whenever a number is first chosen on successive opens.</para>
        /// </remarks>
        public CaclulatorDropDownStyle CaclulatorDropDownStyle
        {
            get
            {
                // Read from the control, so this throws outside edit mode.
                return this.UltraCalculatorDropDown.CaclulatorDropDownStyle;
            }
        }

        /// <summary>
        /// Gets or sets the value to display as the drop down's display value.
        /// Typically this is the same as the value property unless calculators
        /// are allowed to keep a running value or the display may be intentionally
        /// different.
        /// </summary>
        public decimal DisplayValue
        {
            get
            {
                // Reads the same field as Value, but unconverted and without the edit-mode check.
                return this.decimalValue ;
            }
            set
            {
                // Converting a decimal to decimal returns the same number.
                decimal d = System.Convert.ToDecimal(value) ;
                // Only a differing number is routed through Value, which applies the edit-mode
                // check and raises the change event.
                if ( this.decimalValue != d )
                {
                    this.Value = d ;
                }
            }
        }

        /// <summary>
        /// Returns the UltraWinCalc for the UltraCalculatorDropDown
        /// </summary>
        internal CalcDropDownHost CalcDropDownHost
        {
            get
            {
                // Goes through UltraCalculatorDropDown, so it also throws outside edit mode.
                return this.UltraCalculatorDropDown.CalcDropDownHost;
            }
        }

        /// <summary>
        /// Returns the UltraCalculatorDropDown associated with the editor.
        /// </summary>
        /// <exception cref="System.Exception">The UltraCalculatorDropDown of the editor is null</exception>
        /// <exception cref="System.Exception">The editor is not in edit mode</exception>
		internal UltraCalculatorDropDown UltraCalculatorDropDown
		{
			get
			{
				// Outside edit mode this throws whether or not a control is set. In edit mode, a
				// null control throws with a different message.
				if (this.IsInEditMode)
                    if (this.control != null)
                        return this.control;
                    else
                        throw new Exception(SR.GetString("LE_V2_Exception_12"));
				else
					throw new Exception( SR.GetString("LE_V2_Exception_13"));
			}
		}

        /// <summary>
        /// OK, F4 and, with auto close-up, Enter or equals set this true. DoDropDown and the
        /// Cancel handler reset it to false, so a close by Escape or Cancel leaves it false.
        /// </summary>
        internal bool ClosedThruOkPress
        {
            get { return this.closedThruOkPress; }
            set { this.closedThruOkPress = value; }
        }

        /// <summary>
        /// Returns the EmbeddableTextBox used in editing.
        /// </summary>
        internal EmbeddableTextBox TextBox
        {
            get
            {
                // The text box is created lazily on first access. After disposal it is never
                // created, so this returns null if it did not already exist.
                if (this.textBox == null && !this.Disposed)
                {
					try
					{

                        // The unmanaged-code assert comes before constructing the
                        // permission-carrying text box. If either step throws, a plain
                        // EmbeddableTextBox is used instead.
                        SecurityPermission perm = new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
                        perm.Assert();

						this.textBox = new EmbeddableTextBoxWithUIPermissions();
					}
					catch 
					{
						this.textBox = new EmbeddableTextBox();
					}
					finally
					{

						// The finally block wires the handlers, hides the box and removes its
						// border whichever type was created. The handlers come from cached
						// delegates.
						this.textBox.MouseDown += TextBoxMouseDownEventHandler ;
						this.textBox.KeyDown += TextBoxKeyDownEventHandler ;
						this.textBox.TextChanged += TextBoxTextChangedEventHandler;
						this.textBox.Visible = false;
						this.textBox.BorderStyle = BorderStyle.None;
					}
                }

                return this.textBox;
            }
	    }

		/// <summary>
		/// Holds the text box position saved by DoDropDown, which DoCloseUp restores.
		/// </summary>
		private Point textBoxLocationBeforeDropDown;
		private bool closedThruOkPress = false;
        private EmbeddableTextBox textBox = null;
		private MouseEventHandler textBoxMouseDownEventHandler = null;
		private KeyEventHandler	textBoxKeyDownEventHandler = null;
		private EventHandler textBoxTextChangedEventHandler = null;
        /// <summary>
        /// The single stored number behind Value, DisplayValue and DecimalValue; it is zero until
        /// set.
        /// </summary>
        private decimal decimalValue = 0;
        /// <summary>
        /// The calculator's display is committed through Value before the element closes, so the
        /// accepted result is in place when close-up runs. This happens only when the edited
        /// element is a calculator element.
        /// </summary>
        internal void HandleCalcControlOkClicked( object sender, System.EventArgs e )
        {
            this.ClosedThruOkPress = true ;

            EmbeddableCalcDropDownUIElement elem = this.ElementBeingEdited as EmbeddableCalcDropDownUIElement ;

            if(elem!=null)
            {
                this.Value = this.CalcDropDownHost.UltraCalculator.DisplayValue ;
                elem.CloseUpEditor_DoNotUse() ;
            }
        }

        /// <summary>
        /// Closes without assigning Value, so the number stored before dropping down is kept.
        /// </summary>
        internal void HandleCalcControlCancelClicked( System.Object sender, System.EventArgs e )
        {
            this.ClosedThruOkPress = false ;

            EmbeddableCalcDropDownUIElement elem = this.ElementBeingEdited as EmbeddableCalcDropDownUIElement ;

            if (elem!=null)
            {
                elem.CloseUpEditor_DoNotUse() ;
            }
        }
		
		/// <summary>
		/// Returns the MouseEvent handler for the text editor
		/// </summary>
		private MouseEventHandler TextBoxMouseDownEventHandler
		{
			get
			{
				// Each delegate is created once and cached, so every read returns the same
				// instance.
				if (this.textBoxMouseDownEventHandler == null)
					this.textBoxMouseDownEventHandler = new MouseEventHandler(OnTextBoxMouseDown);

				return this.textBoxMouseDownEventHandler;
			}
		}

		/// <summary>
		/// Returns the TextChanged event handler for the text editor
		/// </summary>
		private EventHandler TextBoxTextChangedEventHandler
		{
			get
			{
				if (this.textBoxTextChangedEventHandler == null)
					this.textBoxTextChangedEventHandler = new EventHandler(OnTextBoxTextChanged);

				return this.textBoxTextChangedEventHandler;
			}
		}

		/// <summary>
		/// Returns the KeyDown event handler for the text editor
		/// </summary>
		private KeyEventHandler TextBoxKeyDownEventHandler
		{
			get
			{
				if (this.textBoxKeyDownEventHandler == null)
					this.textBoxKeyDownEventHandler = new KeyEventHandler(OnTextBoxKeyDown);

				return this.textBoxKeyDownEventHandler;
			}
		}

		/// <summary>
		/// Called when the mouse goes down while the editor is editing text
		/// </summary>
		/// <param name="sender">The event sender object.</param>
		/// <param name="e">A System.Windows.Forms.MouseEventArgs containing the event data.</param>
		private void OnTextBoxMouseDown(object sender, MouseEventArgs e)
		{
			// A mouse press in the text box is raised on the edited element as that element's own
			// mouse-down event.
			this.ElementBeingEdited.RaiseMouseDownEvent(this.ElementBeingEdited, e, true);
		}
	
		/// <summary>
		/// Called when a KeyDown event is fired in the text box
		/// </summary>
		/// <param name="sender">The event sender object.</param>
		/// <param name="e">A System.Windows.Forms.KeyEventArgs containing the event data.</param>
		private void OnTextBoxKeyDown(object sender, KeyEventArgs e)
		{
			//no action necessary.
		}

		/// <summary>
		/// Called when a text box's text has changed.
		/// </summary>
		/// <param name="sender">The event sender object.</param>
		/// <param name="e">A System.EventArgs that contains no event data.</param>
		private void OnTextBoxTextChanged(object sender, System.EventArgs e)
		{
            // Every text change is copied to the control's Text. Because this goes through
            // UltraCalculatorDropDown, it throws outside edit mode.
            this.UltraCalculatorDropDown.Text = this.TextBox.Text;
		}
		#region IEmbeddableTextBoxListener Members

		/// <summary>
		/// Enter passes the stored number back through the setter and marks the children for
		/// re-layout, so the displayed text is redrawn.
		/// </summary>
		void IEmbeddableTextBoxListener.OnKeyDown(KeyEventArgs keyEvent)
		{
			if (keyEvent.KeyCode == Keys.Enter)
			{
				this.Value = this.DisplayValue;
				this.ElementBeingEdited.DirtyChildElements( );
			}
		}

		void IEmbeddableTextBoxListener.OnTextChanged()
		{
		}

		/// <summary>
		/// Declared public rather than as an explicit interface member, so it is callable on the
		/// editor directly; it does nothing.
		/// </summary>
		public void OnKeyUp(KeyEventArgs e)
		{
			// don't need to do anything here
		}

		void IEmbeddableTextBoxListener.OnLeave()
		{
		}

		void IEmbeddableTextBoxListener.OnMouseWheel(MouseEventArgs e)
		{
			//No action necessary.
		}

		#endregion //IEmbeddableTextBoxListener Members


		/// <summary>
		/// Drops the drop down portion of the editor if it is a drop down editor.
		/// </summary>
		protected override bool DoDropDown()
		{

			//mark as fasle since we have not responded to buttons yet
			this.ClosedThruOkPress = false;

			//drop down only if the drop down was not cancelled
			if (!UltraCalculatorDropDown.OnDropDown())
			{

				// Preparation continues only when OnDropDown returns false and the edited element
				// is a calculator element. Otherwise this returns false, and the only effect is
				// resetting the OK flag.
				EmbeddableCalcDropDownUIElement elem = this.ElementBeingEdited as EmbeddableCalcDropDownUIElement ;	

				if (elem != null)
				{

					// make sure the current value is updated before we show the dropdown
					this.Value = this.TextBox.Text ;
					// Re-layout and preparation follow the text commit, so the drop down opens on
					// the current value.
					elem.DirtyChildElements(true);
					elem.PrepareDropDown();
                    
                    // redisplay the last value set for reappearance
                    if ( this.CaclulatorDropDownStyle == CaclulatorDropDownStyle.KeepCurrentValue)
                    {
                        // In KeepCurrentValue mode the text is replayed one character at a time;
                        // "12.5" pushes "1", "2", "." and "5". decimal.Parse runs first, so
                        // unparseable text throws before anything is pushed and the error is
                        // swallowed.
                        try
                        {
                            decimal.Parse( this.TextBox.Text ) ;
                            for (int i = 0; i < this.TextBox.Text.Length; i++)
                            {
                                this.CalcDropDownHost.UltraCalculator.PushButton(this.TextBox.Text[i].ToString());
                            }
                        }
                        catch { }
                    }

					// The control's own button pushes run after any replay of the text.
					this.UltraCalculatorDropDown.PushButtonsForDropDown();
					
					// The position is saved before the text box moves to (-10000,-10000), which
					// keeps it out of view while the calculator is shown.
					textBoxLocationBeforeDropDown = this.TextBox.Location;
					this.TextBox.Location = new Point(-10000,-10000);					
					return true;
				}

			}
			return false;
		}

		/// <summary>
		/// Performs actions after the drop down editor closes.
		/// </summary>
		protected override void DoCloseUp()
		{
			// Only a calculator element is closed. For other element types nothing is restored.
			EmbeddableCalcDropDownUIElement elem = ElementBeingEdited as EmbeddableCalcDropDownUIElement;
			if (elem != null)
			{
				// Restores the position saved by DoDropDown, then shows and focuses the text box
				// so typing resumes there.
				this.TextBox.Location = this.textBoxLocationBeforeDropDown;
				this.TextBox.Show();
				this.TextBox.Focus();

				elem.CloseUpEditor_DoNotUse();

				// The control is notified last, after the element has closed.
				this.UltraCalculatorDropDown.OnCloseUp();
			}
		}

		/// <summary>
		/// Returns a bool indicating whether the editor supports drop down portion.
		/// </summary>
		public override bool SupportsDropDown
		{
			// Always true, which lets the base editor call DoDropDown and DoCloseUp.
			get{return true;}
		}

		// OnOwnerKeyDown above needs the owner's key events.
		protected override bool WantsOwnerKeyEvents { get { return true; } }
	}
}
