/*
 * Implements a Windows Forms control that shows a numeric edit field and drops a calculator down
 * below it. Nearly every calculator setting, memory operation and button press is passed straight
 * to the UltraCalculator held by a lazily built CalcDropDownHost. The control itself keeps only
 * its own two appearances, border style, drop-down size, drop-down style and the close-on-equals
 * flag. Focus and keys run through a CalcDropDownEditor: entering or focusing the control puts
 * that editor into edit mode, and the editor's key events come back here so Tab navigation and the
 * control's own key events still work. Calculator events reach subscribers through the protected
 * internal On* invokers, and the drop-down events through the internal Raise* methods.
 */
namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
    #region using

    using System;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Drawing;
    using System.Drawing.Design;
    using System.Windows.Forms;
    using Infragistics.Shared;
    using Infragistics.Win;
    
    #endregion // using

    /// <summary>
    /// A control with a drop-down <see cref="UltraCalculator"/>.    
    /// </summary>
    /// <remarks>
    /// <para>The root of the element hierarchy for the UltraCalculatorDropDown is represented by <see cref="UltraCalculatorDropDownUIElement"/>,  a <see cref="ControlUIElementBase"/>.</para>
    /// </remarks>   
    [LicenseProvider(typeof(Infragistics.Shared.UltraLicenseProvider))]
    [DefaultEvent("BeforeDropDown")]
    [ToolboxBitmap(typeof(UltraCalculatorDropDown))]
    [DefaultProperty("Buttons")]
    [Designer(typeof(UltraCalculatorDropDownDesigner), typeof(IDesigner))]
    [AccessibleDescription("UltraCalculatorDropDown")]    
    public partial class UltraCalculatorDropDown : Infragistics.Win.UltraWinEditors.UltraControlBase, IProvidesEmbeddableEditor, IUltraLicensedComponent
    {
        #region Private Vars

        /// <summary>
        /// Value that ResetCaclulatorDropDownStyle restores and
        /// ShouldSerializeCaclulatorDropDownStyle compares against, so a style equal to it is left
        /// out of generated code.
        /// </summary>
        private const CaclulatorDropDownStyle DEFAULT_CALCULATOR_DROP_DOWN_STYLE = CaclulatorDropDownStyle.ResetToZero;

        /// <summary>
        /// Backing delegate for BeforeButtonClicked: the explicit add and remove accessors write
        /// here and OnBeforeButtonClicked invokes it. Each handler field below is paired in the
        /// same way with its own event and invoker.
        /// </summary>
        private BeforeButtonClickedEventHandler beforeButtonClickedEventHandler;

		/// <summary>
		/// Backing delegate for AfterCalculationComplete, invoked only from
		/// OnAfterCalculationComplete, and only once the control has been created.
		/// </summary>
		private EventHandler afterCalculationCompleteEventHandler;

        /// <summary>
        /// Handler for BeforeCalculatePending event
        /// </summary>
		private BeforeCalculatePendingEventHandler beforeCalculatePendingEventHanlder;

		/// <summary>
		/// Handler for AfterCalculatePending event
		/// </summary>
		private EventHandler afterCalculatePendingEventHanlder;

        /// <summary>
        /// Handler for BeforeCalculateImmediate event
        /// </summary>
        private BeforeCalculateImmediateEventHandler beforeCalculateImmediateEventHandler;

        /// <summary>
        /// Handler for AfterCalculateImmediate event
        /// </summary>
        private EventHandler afterCalculateImmediateEventHandler;

        /// <summary>
        /// Handler for DefaultCalculationFail event
        /// </summary>
        private BeforeDefaultCalculationFailEventHandler onDefaultCalculationFailEventHandler;

        /// <summary>
        /// Handler for BeforeActionButtonPressed event
        /// </summary>
        private BeforeCalculateImmediateEventHandler beforeActionButtonPressedEventHandler;

        /// <summary>
        /// Handler for AfterActionButtonPressed event
        /// </summary>
        private EventHandler afterActionButtonPressedEventHandler;

		/// <summary>
		/// Fires before the drop-down is dropped down.
		/// </summary>
		private CancelEventHandler dropDownEventHandler;

		/// <summary>
		/// Fires after the drop-down is dropped down
		/// </summary>
		private EventHandler afterDropDownEventHandler;

		/// <summary>
		/// Fires after the drop-down has closed up
		/// </summary>
		private EventHandler afterCloseUpEventHandler;

        /// <summary>
        /// Stored drop-down style, read and written only through the CaclulatorDropDownStyle
        /// property and its reset and serialize helpers. Assigning it sends no notification and
        /// does not repaint.
        /// </summary>
        private CaclulatorDropDownStyle caclulatorDropDownStyle;

        /// <summary>
        /// Baseline size: ShouldSerializeDropDownSize compares DropDownSize with it, and
        /// ResetDropDownSize copies it back. Because it is readonly, it stays fixed for the life of
        /// the control.
        /// </summary>
        private readonly Size defaultDropDownSize;

        /// <summary>
        /// Size that is pushed onto the host every time CalcDropDownHost is read, so a new value
        /// takes effect on the next access rather than at the moment it is set.
        /// </summary>
        private Size dropDownSize;

        /// <summary>
        /// Returned unchanged through the explicit IUltraLicensedComponent.License implementation.
        /// </summary>
        private UltraLicense license;

        /// <summary>
        /// Backs AutoCloseUpOnEquals. ResetAutoCloseUpOnEquals sets it to false.
        /// </summary>
        private bool autoCloseUpOnEquals;

        /// <summary>
        /// Raw border style as the user set it. BorderStyleResolved turns Default into Inset, and
        /// that resolved value is what the height calculation uses.
        /// </summary>
        private UIElementBorderStyle borderStyle;

        /// <summary>
        /// Component container created in InitializeComponent and disposed only on an explicit
        /// Dispose(true).
        /// </summary>
        private System.ComponentModel.Container components;

        /// <summary>
        /// Root UI element. It is built on the first read of ControlUIElement, and Dispose disposes
        /// it and clears the field.
        /// </summary>
        private UltraCalculatorDropDownUIElement calcDropDownDropDownUIElement;

        /// <summary>
        /// Cached delegate, so that both appearance holders subscribe the same
        /// OnSubObjectPropChanged instance.
        /// </summary>
        private Infragistics.Shared.SubObjectPropChangeEventHandler subObjectPropChangeHandler;

        /// <summary>
        /// Editor built with only the owner control. It drives edit mode, focus, drop-down and
        /// close-up, and its KeyDown, KeyPress and KeyUp events are the ones Dispose detaches.
        /// </summary>
        private CalcDropDownEditor calcDropDownEditor;

        /// <summary>
        /// Second editor, created by the Editor property with OwnerInfo and kept apart from
        /// calcDropDownEditor.
        /// </summary>
        private CalcDropDownEditor editor;

        /// <summary>
        /// Holder for the control's own Appearance, created lazily by the Appearance getter or
        /// setter. While it is null, HasAppearance reports false without creating anything.
        /// </summary>
        private AppearanceHolder calculatorAppearance;

        /// <summary>
        /// Holder for ButtonAppearance. It follows the same lazy pattern as calculatorAppearance
        /// and feeds ResolveButtonAppearance.
        /// </summary>
        private AppearanceHolder buttonAppearance;

        /// <summary>
        /// Host of the drop-down UltraCalculator, created on the first read of CalcDropDownHost and
        /// resized on every read.
        /// </summary>
        private CalcDropDownHost calcDropDownHost;

        /// <summary>
        /// Owner object for the embeddable editor, created on the first read of OwnerInfo.
        /// </summary>
        private UltraCalculatorDropDownOwnerInfo ownerInfo;

        /// <summary>
        /// Raised only while OnEditorKeyDown calls Focus for a Tab inside a UserControl parent.
        /// OnEnter and OnGotFocus see it and return early instead of putting the editor back into
        /// edit mode. The finally block there always clears it.
        /// </summary>
        private bool suppressGotFocus;

        #region Events

        /// <summary>
        /// Occurs before a calculator button is clicked.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculator_E_BeforeButtonClicked")]
        public event BeforeButtonClickedEventHandler BeforeButtonClicked
        {
            // The accessors only combine into, or remove from, the private delegate; nothing is
            // raised here. Removing a handler that was never added leaves the field unchanged, as
            // Delegate.Remove does.
            add { this.beforeButtonClickedEventHandler += value; }
            remove { this.beforeButtonClickedEventHandler -= value; }
        }

        /// <summary>
        /// Occurs after a calculation has completed.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculator_E_AfterCalculationComplete")]
        public event EventHandler AfterCalculationComplete
        {
            add { this.afterCalculationCompleteEventHandler += value; }
            remove { this.afterCalculationCompleteEventHandler -= value; }
        }

        /// <summary>
        /// Occurs before a pending calculation is performed.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculator_E_BeforeCalculatePending")]
        public event BeforeCalculatePendingEventHandler BeforeCalculatePending
        {
            add { this.beforeCalculatePendingEventHanlder += value; }
            remove { this.beforeCalculatePendingEventHanlder -= value; }
        }

        /// <summary>
        /// Occurs after a pending calculation is performed.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculator_E_AfterCalculatePending")]
        public event EventHandler AfterCalculatePending
        {
            add { this.afterCalculatePendingEventHanlder += value; }
            remove { this.afterCalculatePendingEventHanlder -= value; }
        }

        /// <summary>
        /// Occurs before an immediate calculation is performed.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculator_E_BeforeCalculateImmediate")]
        public event BeforeCalculateImmediateEventHandler BeforeCalculateImmediate
        {
            add { this.beforeCalculateImmediateEventHandler += value; }
            remove { this.beforeCalculateImmediateEventHandler -= value; }
        }

        /// <summary>
        /// Occurs after an immediate calculation is performed.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculator_E_AfterCalculateImmediate")]
        public event EventHandler AfterCalculateImmediate
        {
            add { this.afterCalculateImmediateEventHandler += value; }
            remove { this.afterCalculateImmediateEventHandler -= value; }
        }

        /// <summary>
        /// Occurs when a default calculation fails.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculator_E_DefaultCalculationFail")]
        public event BeforeDefaultCalculationFailEventHandler DefaultCalculationFail
        {
            // The handler is stored in onDefaultCalculationFailEventHandler and run by
            // OnDefaultCalculationFail with OnDefaultCalculationFailEventArgs.
            add { this.onDefaultCalculationFailEventHandler += value; }
            remove { this.onDefaultCalculationFailEventHandler -= value; }
        }

        /// <summary>
        /// Occurs before an action button is pressed.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculator_E_BeforeActionButtonPressed")]
        public event BeforeCalculateImmediateEventHandler BeforeActionButtonPressed
        {
            // Uses the same delegate type, BeforeCalculateImmediateEventHandler, as
            // BeforeCalculateImmediate, so one handler method can serve both events.
            add { this.beforeActionButtonPressedEventHandler += value; }
            remove { this.beforeActionButtonPressedEventHandler -= value; }
        }

        /// <summary>
        /// Occurs after an action button is pressed.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculator_E_AfterActionButtonPressed")]
        public event EventHandler AfterActionButtonPressed
        {
            add { this.afterActionButtonPressedEventHandler += value; }
            remove { this.afterActionButtonPressedEventHandler -= value; }
        }

        /// <summary>
        /// Occurs before the drop-down calculator is dropped down.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculatorDropDown_E_BeforeDropDown")]
        public event CancelEventHandler BeforeDropDown
        {
            // BeforeDropDown handlers are stored in dropDownEventHandler and run by
            // RaiseBeforeDropDown. If a handler sets Cancel on the CancelEventArgs,
            // RaiseBeforeDropDown returns true to its caller.
            add { this.dropDownEventHandler += value; }
            remove { this.dropDownEventHandler -= value; }
        }

        /// <summary>
        /// Occurs after the drop-down calculator is dropped down.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculatorDropDown_E_AfterDropDown")]
        public event EventHandler AfterDropDown
        {
            add { this.afterDropDownEventHandler += value; }
            remove { this.afterDropDownEventHandler -= value; }
        }

        /// <summary>
        /// Occurs after the drop-down calculator has closed up.
        /// </summary>
        [LocalizedCategory("LC_Action"), LocalizedDescription("LD_UltraCalculatorDropDown_E_AfterCloseUp")]
        public event EventHandler AfterCloseUp
        {
            add { this.afterCloseUpEventHandler += value; }
            remove { this.afterCloseUpEventHandler -= value; }
        }

        #endregion Events

        /// <summary>
        /// Creates the host on first use, passing this control as its owner. On every read, not
        /// only the first, it then applies dropDownSize. Almost every Calculator* property and
        /// ShouldSerialize* or Reset* helper goes through here, so reading any of them builds the
        /// host if it does not exist yet.
        /// </summary>
        internal CalcDropDownHost CalcDropDownHost
        {
            get
            {
                if ( null == this.calcDropDownHost )
                    this.calcDropDownHost = new CalcDropDownHost( this );

                // Reapplied on each read because the DropDownSize setter only stores the field.
                // This line is how a changed size reaches the host.
                this.calcDropDownHost.Size = this.dropDownSize;

                return this.calcDropDownHost;
            }
        }

        /// <summary>
        /// Determines whether the <see cref="DropDownSize"/> property should be persisted in code gen.        
        /// </summary>
        /// <returns>True if property contents are different than the default setting.</returns>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected bool ShouldSerializeDropDownSize()
        {
            // Width and height are compared separately. For example, with a baseline of 200 by
            // 150, a size of 200 by 160 differs in height and is serialized, while 200 by 150 is
            // not.
            if( this.DropDownSize.Height != defaultDropDownSize.Height ||
                this.DropDownSize.Width != defaultDropDownSize.Width )
                return true;
    
            return false;
        
        }    

        /// <summary>
        /// Determines whether the <see cref="BorderStyle"/> property should be persisted in code gen.        
        /// </summary>
        /// <returns>True if property contents are different than the default setting.</returns>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected bool ShouldSerializeBorderStyle()
        {
            // Only Default is left out of generated code. An explicit Inset is still written, even
            // though BorderStyleResolved draws Default the same way.
            return BorderStyle != UIElementBorderStyle.Default;
        }
    
        /// <summary>
        /// Resets the <see cref="DropDownSize"/> property to its default contents.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetDropDownSize()
        {
            // Goes through the DropDownSize setter, which only stores the value; the host picks it
            // up the next time CalcDropDownHost is read.
            this.DropDownSize = defaultDropDownSize;
        }
    
        /// <summary>
        /// Resets the <see cref="AutoCloseUpOnEquals"/> property to its default contents.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetAutoCloseUpOnEquals()
        {
            // Writes the field directly, so no change notification or repaint follows.
            this.autoCloseUpOnEquals = false;
        }
        
        /// <summary>
        /// Resets the <see cref="BorderStyle"/> property to its default contents.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetBorderStyle()
        {
			// Set to default so that the resolved border style is used.
            this.borderStyle = UIElementBorderStyle.Default;

			// Mark the child elements dirty
			this.ControlUIElement.DirtyChildElements();
		}
    
        /// <summary>
        /// Determines whether the <see cref="CalculatorMemoryDisplayText"/> property should be persisted in code gen.        
        /// </summary>
        /// <returns>True if property contents are different than the default setting.</returns>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeCalculatorMemoryDisplayText()
        {
            // The UltraCalculator decides whether its own settings need serializing; this wrapper
            // only forwards the question. Calling it creates the host if it is missing.
            return this.CalcDropDownHost.UltraCalculator.ShouldSerializeMemoryDisplayText();
        }

        /// <summary>
        /// Determines whether the <see cref="CalculatorShowCustomButtons"/> property should be persisted in code gen.        
        /// </summary>
        /// <returns>True if property contents are different than the default setting.</returns>
        public bool ShouldSerializeCalculatorShowCustomButtons()
        {
            // Forwarded unchanged. Whether custom buttons are shown and which ones exist are
            // decided by the calculator through CalculatorShowCustomButtons and Buttons.
            return this.CalcDropDownHost.UltraCalculator.ShouldSerializeShowCustomButtons();
        }
    
        /// <summary>
        /// Determines whether the <see cref="CalculatorShowMemoryButtons"/> property should be persisted in code gen.        
        /// </summary>
        /// <returns>True if property contents are different than the default setting.</returns>
        public bool ShouldSerializeCalculatorShowMemoryButtons()
        {
            return this.CalcDropDownHost.UltraCalculator.ShouldSerializeShowMemoryButtons();
        }

        /// <summary>
        /// Resets the <see cref="CalculatorMemoryDisplayText"/> property to its default contents.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetCalculatorMemoryDisplayText()
        {
            // The reset is forwarded to the calculator, and this control raises no property change
            // of its own.
            this.CalcDropDownHost.UltraCalculator.ResetMemoryDisplayText();
        }
    
        /// <summary>
        /// Resets the <see cref="CalculatorShowCustomButtons"/> property to its default contents.
        /// </summary>
        public void ResetCalculatorShowCustomButtons()
        {
            this.CalcDropDownHost.UltraCalculator.ResetShowCustomButtons();
        }
    
        /// <summary>
        /// Resets the <see cref="CalculatorShowMemoryButtons"/> property to its default contents.
        /// </summary>
        public void ResetCalculatorShowMemoryButtons()
        {
            this.CalcDropDownHost.UltraCalculator.ResetShowMemoryButtons();
        }

        #endregion Private Vars

        #region Constructor/Destructor

        #region Constructor

        /// <summary>
        /// Creates the container that Dispose(true) later disposes; this class adds nothing to it.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion Constructor
    
        #region Dispose


		/// <summary>
		/// Overridden. Called when the control receives input focus.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnGotFocus(EventArgs e)
		{
			// Base runs first, so GotFocus subscribers are notified even when the edit-mode
			// handling below is skipped.
			base.OnGotFocus(e);

			// True only during the Tab-inside-UserControl path of OnEditorKeyDown. Returning here
			// stops that explicit Focus call from entering edit mode again and sending focus back
			// to the editor.
			if (this.suppressGotFocus)
				return;

			// Edit mode needs the embeddable editor element from the element tree. If layout has
			// not produced one yet, the control stays out of edit mode and keeps focus itself.
			if (!this.CalcDropDownEditor.IsInEditMode)
			{
				EmbeddableCalcDropDownUIElement editorElement = this.ControlUIElement.GetDescendant(typeof(EmbeddableCalcDropDownUIElement)) as EmbeddableCalcDropDownUIElement;
				if (editorElement != null)
					this.CalcDropDownEditor.EnterEditMode(editorElement);
			}

			// Checked again, rather than placed in an else branch, so that both the case just
			// entered and the one already active pass focus on to the editor.
			if (this.CalcDropDownEditor.IsInEditMode)
				this.CalcDropDownEditor.Focus();
		}

        /// <summary>
        /// Called when the control gets focus.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnEnter(EventArgs e)
        {
            // Base runs first so that Enter subscribers fire before the editor takes over.
            base.OnEnter (e);

            // Same guard as in OnGotFocus: do nothing while OnEditorKeyDown is moving focus for a
            // Tab.
            if (this.suppressGotFocus)
                return;

            // Make sure the ControlUIElement gets sized, e.g. when
            // ALT+TAB'ing back into the app
            this.ControlUIElement.DirtyChildElements(true);
            // If dirtying left no child elements, Update forces an immediate paint. That paint
            // builds the element tree, so the editor element can be found below.
            if (0 == this.ControlUIElement.ChildElements.Count)
                this.Update();

            EmbeddableCalcDropDownUIElement editorElement = this.ControlUIElement.GetDescendant(typeof(EmbeddableCalcDropDownUIElement)) as EmbeddableCalcDropDownUIElement;
            // The CalcDropDownEditor read in this condition has already created
            // calcDropDownEditor, so the field is set on the next line. If there is no editor
            // element, nothing happens here, and OnGotFocus, which Windows Forms raises after
            // Enter, makes the same attempt.
            if (editorElement != null && !this.CalcDropDownEditor.IsInEditMode)
                this.calcDropDownEditor.EnterEditMode(editorElement);
        }

		/// <summary>
		/// Callback from the calc drop down editor.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="args"></param>
		protected virtual void OnEditorKeyDown(object sender, KeyEventArgs args)
		{
			// Call base method in control so that it'll raise the event
			// for us automatically
			this.OnKeyDown(args);

			// A KeyDown subscriber of this control that sets Handled stops the key here. Owner
			// subscribers, Tab handling and the text box listener then never see it.
			if (args.Handled)
				return;

			// We can get the key down from calc drop down editor. Send off to base impl
			// to give owner subscribers opportunity to the event.
			this.OwnerInfo.RaiseKeyDown(args);

			// Set only for Tab and Shift+Tab. When it is true the method returns before reaching
			// the text box listener, so these keys are never passed on to the field's text box.
			bool goodNavigationKey = false;
            // KeyData must match exactly. Ctrl+Tab or Alt+Tab carry extra modifier bits, so they
            // skip this branch and go on to the text box listener.
            if ( args.KeyData == Keys.Tab || args.KeyData == ( Keys.Tab | Keys.Shift ) )
            {
				goodNavigationKey = true;

				// If tabbing or shift+tabbing, then tab forwards or backwards respectively.
				bool isTabbingForward = true;
				// The direction comes from the live keyboard state through Control.ModifierKeys,
				// not from KeyData.
				if ((Control.ModifierKeys & Keys.Shift) == Keys.Shift)
					isTabbingForward = false;

                // Handle tab when acting as UserControl
                try
                {
                    // Inside a UserControl, the control first takes focus back from the editor and
                    // then hands the key to its own ProcessDialogKey, instead of calling
                    // SetFocusToNextControl.
                    if ( this.Parent is System.Windows.Forms.UserControl)
                    {
                        // Raised before Focus so the Enter and GotFocus overrides return early
                        // instead of putting the editor back into edit mode and handing focus
                        // straight back to it.
                        this.suppressGotFocus = true;
                        // ProcessDialogKey runs only if Focus succeeds, and its result becomes
                        // Handled. Either way the method returns here, and the finally block
                        // clears the flag.
                        if ( true == this.Focus() )
                            args.Handled = ProcessDialogKey( args.KeyData );

                        return;
                    }
                }
                finally
                {
                    // Runs on the early return as well, so the flag cannot stay set after this
                    // block. On the path outside a UserControl it was never raised.
                    this.suppressGotFocus = false;
                }

                // Outside a UserControl parent, focus moves to the next control, or to the
                // previous one for Shift+Tab. The key is not marked Handled.
                this.SetFocusToNextControl(isTabbingForward);
            }                

			// Cancel the input otherwise you'll get a beep
			if (goodNavigationKey)
				return;

			// Let embeddable text box process key also. This is need for 
			// auto completion.
			// 
			IEmbeddableTextBoxListener textBoxListener = this.CalcDropDownEditor as IEmbeddableTextBoxListener;
			// Keys that are not navigation keys reach the editor's text box listener last, after
			// the control's own KeyDown subscribers and the owner's. The result of the as-cast is
			// used without a null check, so the editor must implement IEmbeddableTextBoxListener.
			textBoxListener.OnKeyDown(args);
		}

        /// <summary>
        /// Releases the resources used by the UltraCalculatorDropDown.
        /// </summary>
        /// <param name="disposing">True if disposing explicitly.</param>
        protected override void Dispose( bool disposing )
        {
            // The container and the editor key handlers are released only on an explicit Dispose.
            // The editors and the root element below are disposed on both the explicit and the
            // finalizer path.
            if ( disposing )
            {
                if ( null != this.components )
                    this.components.Dispose();

                // Detaches the three forwarders so the editor no longer calls back into this
                // control. Removing with a new delegate works because delegate equality compares
                // the target and the method.
                this.CalcDropDownEditor.KeyDown -= new KeyEventHandler(OnEditorKeyDown);
                this.CalcDropDownEditor.KeyPress -= new KeyPressEventHandler(calcDropDownEditor_KeyPress);
                this.CalcDropDownEditor.KeyUp -= new KeyEventHandler(calcDropDownEditor_KeyUp);
            }

            // Each field is nulled after disposal, so a later read of its lazy property builds a
            // fresh instance instead of returning a disposed one.
            if ( null != this.calcDropDownEditor )
            {
                this.calcDropDownEditor.Dispose();
                this.calcDropDownEditor = null;
            }

            if ( null != this.editor )
            {
                this.editor.Dispose();
                this.editor = null;
            }

            if ( null != this.calcDropDownDropDownUIElement )
            {
                this.calcDropDownDropDownUIElement.Dispose();
                this.calcDropDownDropDownUIElement = null;
            }

            // Base disposal comes last, after the objects this control built have been released.
            base.Dispose( disposing );
        }
    
        #endregion Dispose
    
        #endregion Constructor/Destructor
    
        #region Base Class Overrides
    
			#region ControlUIElement

        /// <summary>
        /// Returns the root UIElement (<see cref="UltraCalculatorDropDownUIElement" />) for the UltraCalculatorDropDown.
        /// </summary>
        protected override ControlUIElementBase ControlUIElement
        {
            get 
            {
                // Built on first request with this control as owner. Focus handling, dirtying and
                // editor lookups in this class all go through here, so the element exists as soon
                // as anything asks for it.
                if ( null == this.calcDropDownDropDownUIElement )
                    this.calcDropDownDropDownUIElement = new UltraCalculatorDropDownUIElement( this );

                return calcDropDownDropDownUIElement;
            }
        }

			#endregion ControlUIElement
    
			#region Get/Find/Create

					#region CalculatorEditor

                        /// <summary>
                        /// Gets the <see cref="CalcDropDownEditor"/>.
                        /// </summary>
						internal CalcDropDownEditor CalcDropDownEditor
						{
							get
							{
								// Built lazily with only the owner control. This instance is used
								// for focus, keys, drop-down and close-up, and is separate from
								// the one the Editor property returns.
								if ( null == this.calcDropDownEditor )
                                    this.calcDropDownEditor = new CalcDropDownEditor( this );

								return this.calcDropDownEditor;
							}
						}
                        #endregion CalculatorEditor

            #endregion Get/Find/Create
    
            #region Property: DesignMode
            
            internal bool IsDesignMode
            {
                // Exposes the protected DesignMode value to other types in the assembly.
                get { return this.DesignMode; }
            }

            #endregion Property: IsDesignMode

            #region Property: BorderStyleResolved

    		internal UIElementBorderStyle BorderStyleResolved
            {
	            get 
                { 
                    // Default resolves to Inset; any explicit style is returned unchanged.
                    if ( this.borderStyle == UIElementBorderStyle.Default )
                        return UIElementBorderStyle.Inset;

	                return this.borderStyle; 
	            } 
            }

            #endregion Property: BorderStyleResolved

            #region Property: Appearance

			/// <summary>
			/// Returns or sets the color, fonts, alignment, background image, and other formatting attributes for UltraCalculatorDropDown.
			/// </summary>
			[
				LocalizedDescription("LD_UltraCalculatorDropDown_P_Appearance"),
				LocalizedCategory("LC_Appearance"),
				DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
			]
			public AppearanceBase Appearance
			{
				get
				{
					// Reading creates an empty holder and subscribes it, so just reading
					// Appearance makes the holder non-null. HasAppearance still reports false
					// until the holder actually has an appearance.
					if (null == this.calculatorAppearance)
					{
						this.calculatorAppearance = new AppearanceHolder();
						this.calculatorAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					return this.calculatorAppearance.Appearance;
				}

				set
				{
					// The assignment is skipped only when a holder exists, already has an
					// appearance, and the same object is passed again. In every other case the
					// value is stored and a property change is raised.
					if (null == this.calculatorAppearance ||
						!this.calculatorAppearance.HasAppearance ||
						value != this.calculatorAppearance.Appearance)
					{
						if (null == this.calculatorAppearance)
						{
							this.calculatorAppearance = new AppearanceHolder();
							this.calculatorAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						}

						// The holder object stays the same, so the SubObjectPropChanged
						// subscription made when it was created stays in place.
						this.calculatorAppearance.Appearance = value;
						// Raised only when the value was actually stored, so assigning the same
						// appearance again sends nothing.
						this.NotifyPropChange(ColorPickerEditorPropertyIds.Appearance);
					}
				}
			}

			/// <summary>
			/// Returns or sets the color, fonts, alignment, background image, and other formatting attributes for Button.
			/// </summary>
			[
				LocalizedDescription("LD_UltraCalculatorDropDown_P_ButtonAppearance"),
				LocalizedCategory("LC_Appearance"),
				DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
			]
			public AppearanceBase ButtonAppearance
			{
				get
				{
					// Same lazy pattern as Appearance, but with a separate holder that feeds
					// ResolveButtonAppearance rather than ResolveAppearance.
					if (null == this.buttonAppearance)
					{
						this.buttonAppearance = new AppearanceHolder();
						this.buttonAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					return this.buttonAppearance.Appearance;
				}

				set
				{
					if (null == this.buttonAppearance ||
						!this.buttonAppearance.HasAppearance ||
						value != this.buttonAppearance.Appearance)
					{
						if (null == this.buttonAppearance)
						{
							this.buttonAppearance = new AppearanceHolder();
							this.buttonAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						}

						this.buttonAppearance.Appearance = value;
						// Uses the same id as the Appearance setter, so listeners cannot tell the
						// two changes apart by id alone.
						this.NotifyPropChange(ColorPickerEditorPropertyIds.Appearance);
					}
				}
			}

			/// <summary>
			/// Returns or sets the color, fonts, alignment, background image, and other formatting attributes for the UltraCalculator.Appearance property.
			/// </summary>
			[
				LocalizedDescription("LD_UltraCalculatorDropDown_P_CalculatorAppearance"),
				LocalizedCategory("LC_Appearance"),
				DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
			]
			public AppearanceBase CalculatorAppearance
			{
				get
				{
					// The calculator appearances live on the UltraCalculator, not in this
					// control's holders, so their changes do not go through OnSubObjectPropChanged
					// here.
					return this.CalcDropDownHost.UltraCalculator.Appearance;
				}

				set
				{
					this.CalcDropDownHost.UltraCalculator.Appearance = value;
				}
			}

			/// <summary>
			/// Returns or sets the color, fonts, alignment, background image, and other formatting attributes for the UltraCalculator.ButtonHotTrackingAppearance property.
			/// </summary>
			[
				LocalizedDescription("LD_UltraCalculatorDropDown_P_CalculatorButtonHotTrackingAppearance"),
				LocalizedCategory("LC_Appearance"),
				DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
			]
			public AppearanceBase CalculatorButtonHotTrackingAppearance
			{
				get
				{
					return this.CalcDropDownHost.UltraCalculator.ButtonHotTrackingAppearance;
				}

				set
				{
					this.CalcDropDownHost.UltraCalculator.ButtonHotTrackingAppearance = value;
				}
			}

			/// <summary>
			/// Returns or sets the color, fonts, alignment, background image, and other formatting attributes for the UltraCalculator.ButtonAppearance property.
			/// </summary>
			[
				LocalizedDescription("LD_UltraCalculatorDropDown_P_CalculatorButtonAppearance"),
				LocalizedCategory("LC_Appearance"),
				DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
			]
			public AppearanceBase CalculatorButtonAppearance
			{
				get
				{
					return this.CalcDropDownHost.UltraCalculator.ButtonAppearance;
				}

				set
				{
					this.CalcDropDownHost.UltraCalculator.ButtonAppearance = value;
				}
			}

			/// <summary>
			/// Gets or sets the color, fonts, alignment, background image, and other formatting attributes for the UltraCalculator.EditAppearance property.
			/// </summary>
			[
				LocalizedDescription("LD_UltraCalculatorDropDown_P_CalculatorEditAppearance"),
				LocalizedCategory("LC_Appearance"),
				DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
			]
			public AppearanceBase CalculatorEditAppearance
			{
				get
                {
                    return this.CalcDropDownHost.UltraCalculator.EditAppearance;
				}

				set
				{
                    this.CalcDropDownHost.UltraCalculator.EditAppearance = value;
				}
			}

			/// <summary>
            /// Determines whether the <see cref="CalculatorButtonHotTrackingAppearance"/> property should be persisted in code gen.
			/// </summary>
            /// <returns>True if contents are different than default.</returns>
            [EditorBrowsable(EditorBrowsableState.Never)]
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			internal bool HasCalculatorButtonHotTrackingAppearance
			{
				get
				{
					// Reads the calculator's flag through the host, which creates the host if
					// needed. Unlike HasAppearance, there is no short-cut for a missing object.
					return this.CalcDropDownHost.UltraCalculator.HasButtonHotTrackingAppearance;
				}
			}

			/// <summary>
			/// Determines whether the <see cref="CalculatorButtonAppearance"/> property should be persisted in code gen.
			/// </summary>
            /// <returns>True if contents are different than default.</returns>
            [EditorBrowsable(EditorBrowsableState.Never)]
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			internal bool HasCalculatorButtonAppearance
			{
				get
				{
					return this.CalcDropDownHost.UltraCalculator.HasButtonAppearance;
				}
			}

			/// <summary>
			/// Determines whether the <see cref="CalculatorAppearance"/> property should be persisted in code gen.
			/// </summary>
            /// <returns>True if contents are different than default.</returns>
            [EditorBrowsable(EditorBrowsableState.Never)]
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			internal bool HasCalculatorAppearance
			{
				get
				{
					return this.CalcDropDownHost.UltraCalculator.HasAppearance;
				}
			}

			/// <summary>
			/// Determines whether the <see cref="CalculatorEditAppearance"/> property should be persisted in code gen.
			/// </summary>
            /// <returns>True if contents are different than default.</returns>
            [EditorBrowsable(EditorBrowsableState.Never)]
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			internal bool HasCalculatorEditAppearance
			{
				get
				{
					return this.CalcDropDownHost.UltraCalculator.HasEditAppearance;
				}
			}			

			/// <summary>
            /// Determines whether the <see cref="Appearance"/> property should be persisted in code gen.
			/// </summary>
            /// <returns>True if contents are different than default.</returns>
            [EditorBrowsable(EditorBrowsableState.Never)]
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			internal bool HasAppearance
			{
				get
				{
					// The null check answers the question without creating a holder, which reading
					// the Appearance getter would do.
					return null != this.calculatorAppearance && this.calculatorAppearance.HasAppearance;
				}
			}

			/// <summary>
			/// Determines whether the <see cref="ButtonAppearance"/> property should be persisted in code gen.
			/// </summary>
			/// <returns>True if contents are different than default.</returns>
			[EditorBrowsable(EditorBrowsableState.Never)]
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			internal bool HasButtonAppearance
			{
				get
				{
					return null != this.buttonAppearance && this.buttonAppearance.HasAppearance;
				}
			}

            /// <summary>
            /// Determines whether the <see cref="ButtonAppearance"/> property should be persisted in code gen.        
            /// </summary>
            /// <returns>True if contents are different than default.</returns>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public bool ShouldSerializeButtonAppearance()
            {
                // Both conditions must hold: a holder with an appearance, and that appearance
                // reporting something to serialize. The Has check also keeps the second call off a
                // null holder.
                return this.HasButtonAppearance && this.buttonAppearance.ShouldSerialize();
            }      


            /// <summary>
            /// Determines whether the <see cref="Appearance"/> property should be persisted in code gen.        
            /// </summary>
            /// <returns>True if contents are different than default.</returns>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public bool ShouldSerializeAppearance()
            {
                // Same two-step test as ShouldSerializeButtonAppearance, applied to the field's
                // own appearance holder.
                return this.HasAppearance && this.calculatorAppearance.ShouldSerialize();
            }    

			/// <summary>
			/// Determines whether the <see cref="CalculatorButtonAppearance"/> property should be persisted in code gen.        
			/// </summary>
			/// <returns>True if contents are different than default.</returns>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public bool ShouldSerializeCalculatorButtonAppearance()
			{
				// Forwarded to the calculator, which owns the button appearance of the drop-down.
				return this.CalcDropDownHost.UltraCalculator.ShouldSerializeButtonAppearance();
			}     

			/// <summary>
			/// Determines whether the <see cref="CalculatorButtonHotTrackingAppearance"/> property should be persisted in code gen.        
			/// </summary>
			/// <returns>True if contents are different than default.</returns>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public bool ShouldSerializeCalculatorButtonHotTrackingAppearance()
			{
				return this.CalcDropDownHost.UltraCalculator.ShouldSerializeButtonHotTrackingAppearance();
			}   

			/// <summary>
			/// Determines whether the <see cref="CalculatorAppearance"/> property should be persisted in code gen.        
			/// </summary>
			/// <returns>True if contents are different than default.</returns>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public bool ShouldSerializeCalculatorAppearance()
			{
                return this.CalcDropDownHost.UltraCalculator.ShouldSerializeAppearance();
			}   

			/// <summary>
			/// Determines whether the <see cref="CalculatorEditAppearance"/> property should be persisted in code gen.        
			/// </summary>
            /// <returns>True if contents are different than default.</returns>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public bool ShouldSerializeCalculatorEditAppearance()
			{
				return this.CalcDropDownHost.UltraCalculator.ShouldSerializeEditAppearance();
			}		
        
            /// <summary>
			/// Resets the <see cref="Appearance"/> property to its default contents.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public void ResetAppearance()
            {
                // Does nothing if no appearance was ever assigned. Otherwise it resets the holder,
                // notifies listeners and repaints.
                if (this.HasAppearance)
                {
                    this.calculatorAppearance.Reset();
                    this.NotifyPropChange(PropertyID.Appearance);
                    this.Invalidate();
                }
            }

			/// <summary>
			/// Resets the <see cref="CalculatorAppearance"/> property to its default contents.
			/// </summary>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public void ResetCalculatorAppearance()
			{
				this.CalcDropDownHost.UltraCalculator.ResetAppearance();
			}   

			/// <summary>
			/// Resets the <see cref="CalculatorButtonAppearance"/> property to its default contents.
			/// </summary>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public void ResetCalculatorButtonAppearance()
			{
				this.CalcDropDownHost.UltraCalculator.ResetButtonAppearance();
			}   

			/// <summary>
			/// Resets the <see cref="CalculatorButtonHotTrackingAppearance"/> property to its default contents.
			/// </summary>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public void ResetCalculatorButtonHotTrackingAppearance()
			{
				this.CalcDropDownHost.UltraCalculator.ResetButtonHotTrackingAppearance();
			}   

			/// <summary>
			/// Resets the <see cref="ButtonAppearance"/> property to its default contents.
			/// </summary>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public void ResetButtonAppearance()
			{
				// Same as ResetAppearance, applied to the button holder.
				if (this.HasButtonAppearance)
				{
					this.buttonAppearance.Reset();
					this.NotifyPropChange(PropertyID.Appearance);
					this.Invalidate();
				}
			}

			/// <summary>
			/// Resets the <see cref="CalculatorEditAppearance"/> property to its default contents.
			/// </summary>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public void ResetCalculatorEditAppearance()
			{
				this.CalcDropDownHost.UltraCalculator.ResetEditAppearance();
			}   

            /// <summary>
            /// Called to resolve the appearance of the UltraCalculatorDropDown.
            /// </summary>
            /// <param name="appearance"></param>
            /// <param name="requestedProps"></param>
            public void ResolveAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
            {
                // Explicit settings are merged first, so the defaults below only fill properties
                // that are still requested and not yet set.
                if (this.HasAppearance)
                    AppearanceData.MergeAppearance(ref appearance, this.Appearance.Data, ref requestedProps);             

                // Set default of white as the back color if it wasnt explicitly set
                if ((requestedProps & AppearancePropFlags.BackColor) > 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
                {
                    // White is the fallback background, and clearing the flag from requestedProps
                    // tells later resolvers that BackColor is settled. For example, if BackColor,
                    // ForeColor and TextHAlign are requested and none is set, the method returns
                    // with a white back color, right alignment, and only ForeColor still
                    // requested.
                    appearance.BackColor = Color.White;
                    requestedProps = (requestedProps & ~AppearancePropFlags.BackColor);
                }

                // Set default of TextHAlign to Right if it wasnt explicitly set
                if ((requestedProps & AppearancePropFlags.TextHAlign) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.TextHAlign))
                {
                    // Right alignment is the default for the numeric text unless the appearance
                    // set TextHAlign explicitly.
                    appearance.TextHAlign = HAlign.Right;
                    requestedProps = (requestedProps & ~AppearancePropFlags.TextHAlign);
                }
            }

            /// <summary>
            /// Called to resolve the button appearance of the UltraCalculatorDropDown.
            /// </summary>
            /// <param name="appearance"></param>
            /// <param name="requestedProps"></param>
            public void ResolveButtonAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
            {
                // Button resolution merges ButtonAppearance, not Appearance; the two are resolved
                // independently.
                if (this.HasButtonAppearance)
                    AppearanceData.MergeAppearance(ref appearance, this.ButtonAppearance.Data, ref requestedProps);          

                // Set default of Control as the back color if it wasnt explicitly set
                if ((requestedProps & AppearancePropFlags.BackColor) > 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
                {
                    // Buttons fall back to the system Control color instead of the white used for
                    // the field. Only BackColor gets a default here, so every other requested flag
                    // stays set for later resolvers.
                    appearance.BackColor = SystemColors.Control;
                    requestedProps = (requestedProps & ~AppearancePropFlags.BackColor);
                }
            }

            #endregion Property: Appearance

            #region Property: AutoDetectDecimalSymbol

            /// <summary>
            /// A Boolean value that specifies whether UltraCalculatorDropDown will automatically 
            /// detect the decimal symbol to use.
            /// The default is true.
            /// </summary>
            public bool AutoDetectDecimalSymbol 
            {
                // Pure pass-through: this control keeps no copy, so the value lives only on the
                // host's UltraCalculator.
                get { return this.CalcDropDownHost.UltraCalculator.AutoDetectDecimalSymbol; }
                set { this.CalcDropDownHost.UltraCalculator.AutoDetectDecimalSymbol = value;}
            }

            /// <summary>
            /// Determines whether the <see cref="AutoDetectDecimalSymbol"/> property should be persisted in code gen.        
            /// </summary>
            /// <returns>True if property contents are different than the default setting.</returns>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public bool ShouldSerializeAutoDetectDecimalSymbol()
            {
                return this.CalcDropDownHost.UltraCalculator.ShouldSerializeAutoDetectDecimalSymbol();
            }
    
            /// <summary>
            /// Resets the <see cref="AutoDetectDecimalSymbol"/> property to its default contents.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public void ResetAutoDetectDecimalSymbol()
            {
                this.CalcDropDownHost.UltraCalculator.ResetAutoDetectDecimalSymbol();
            }

            #endregion Property: AutoDetectDecimalSymbol
    
            #region Property: DecimalSymbol

        /// <summary>
        /// A string value representing the symbol used to separate whole numbers from fractional portions of a number.
        /// </summary>
        [
            LocalizedDescription("LDR_UltraCalculator_P_DecimalSymbol"),
            LocalizedCategory("LC_Appearance")
        ]
        public string DecimalSymbol
        {
            // No check is made on the string here; it is stored only on the calculator.
            get	{ return this.CalcDropDownHost.UltraCalculator.DecimalSymbol; }
            set { this.CalcDropDownHost.UltraCalculator.DecimalSymbol = value;}
        }

            /// <summary>
            /// Determines whether the <see cref="DecimalSymbol"/> property should be persisted in code gen.        
            /// </summary>
            /// <returns>True if property contents are different than the default setting.</returns>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public bool ShouldSerializeDecimalSymbol()
            {
                return this.CalcDropDownHost.UltraCalculator.ShouldSerializeDecimalSymbol();
            }
    
            /// <summary>
            /// Resets the <see cref="DecimalSymbol"/> property to its default contents.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public void ResetDecimalSymbol()
            {
                this.CalcDropDownHost.UltraCalculator.ResetDecimalSymbol();
            }

            #endregion Property: DecimalSymbol

            #region Property: AutoDetectGroupSymbol

            /// <summary>
            /// A Boolean value that specifies whether UltraCalculatorDropDown will automatically 
            /// detect the group symbol to use.
            /// The default is true.
            /// </summary>
            public bool AutoDetectGroupSymbol 
            {
                // Pass-through to the calculator, with the same pattern as
                // AutoDetectDecimalSymbol.
                get { return this.CalcDropDownHost.UltraCalculator.AutoDetectGroupSymbol; }
                set { this.CalcDropDownHost.UltraCalculator.AutoDetectGroupSymbol = value;}
            }
    
            /// <summary>
            /// Determines whether the <see cref="AutoDetectGroupSymbol"/> property should be persisted in code gen.        
            /// </summary>
            /// <returns>True if property contents are different than the default setting.</returns>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public bool ShouldSerializeAutoDetectGroupSymbol()
            {
                return this.CalcDropDownHost.UltraCalculator.ShouldSerializeAutoDetectGroupSymbol();
            }
    
            /// <summary>
            /// Resets the <see cref="AutoDetectGroupSymbol"/> property to its default contents.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public void ResetAutoDetectGroupSymbol()
            {
                this.CalcDropDownHost.UltraCalculator.ResetAutoDetectGroupSymbol();
            }

            #endregion Property: AutoDetectGroupSymbol
        
            #region Property: GroupSymbol

                /// <summary>
                /// A string value representing the symbol used to separate groups of digits in a number.
                /// </summary>
                [
                    LocalizedDescription("LDR_UltraCalculator_P_DecimalSymbol"),
                    LocalizedCategory("LC_Appearance")
                ]
                public string GroupSymbol
                {
                        get 
                        { 
                            // Read from, and written to, the calculator only.
                            return this.CalcDropDownHost.UltraCalculator.GroupSymbol; 
                         }
        
                    set
                    {
                        this.CalcDropDownHost.UltraCalculator.GroupSymbol = value;
                    }
                }

            /// <summary>
            /// Determines whether the <see cref="GroupSymbol"/> property should be persisted in code gen.        
            /// </summary>
            /// <returns>True if property contents are different than the default setting.</returns>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public bool ShouldSerializeGroupSymbol()
            {
                return this.CalcDropDownHost.UltraCalculator.ShouldSerializeGroupSymbol();
            }
    
            /// <summary>
            /// Resets the <see cref="GroupSymbol"/> property to its default contents.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public void ResetGroupSymbol()
            {
                this.CalcDropDownHost.UltraCalculator.ResetGroupSymbol();
            }

            #endregion Property: GroupSymbol

			#region Property: DigitGrouping

			/// <summary>
			/// A boolean value indicating whether UltraCalculatorDropDown will insert group symbols when 
			/// displaying numeric input. Group symbols are inserted depending on the GroupSize property.
			/// </summary>
			[
				LocalizedDescription("LDR_UltraCalculator_P_DigitGrouping"),
				LocalizedCategory("LC_Appearance")
			]
			public bool DigitGrouping
			{
                get { return this.CalcDropDownHost.UltraCalculator.DigitGrouping; }
				set 
				{
                    // Takes effect on the calculator immediately, and this control raises no
                    // property change for it.
                    this.CalcDropDownHost.UltraCalculator.DigitGrouping = value;
				}
			}

			/// <summary>
            /// Determines whether the <see cref="DigitGrouping"/> property should be persisted in code gen.        
			/// </summary>
            /// <returns>True if property contents are different than the default setting.</returns>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public bool ShouldSerializeDigitGrouping()
			{
                return this.CalcDropDownHost.UltraCalculator.ShouldSerializeDigitGrouping();
			}

			/// <summary>
            /// Resets the <see cref="DigitGrouping"/> property to its default contents.
			/// </summary>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public void ResetDigitGrouping()
			{
                this.CalcDropDownHost.UltraCalculator.ResetDigitGrouping();
			}

			#endregion Property: DigitGrouping

			#region Property: GroupSize

			/// <summary>
			/// Gets or sets how many digits will be separated by a group symbol when DigitGrouping is true.
			/// </summary>
			/// <remarks>
			/// <p><b>Tip:</b> To insert a group symbol every 3 digits, set this property to 3 and make 
			/// sure the DigitGrouping property is set to true.</p>
			/// </remarks>
			[
				LocalizedDescription("LD_UltraCalculatorDropDown_P_GroupSize"),
				LocalizedCategory("LC_Behavior")
			]
			public int GroupSize
			{
                get { return this.CalcDropDownHost.UltraCalculator.GroupSize; }
				set 
				{
                    // No range check is made here; any int is forwarded unchanged. A value of 0 or
                    // a negative number, for instance, reaches the calculator as it is, and the
                    // calculator alone decides how to treat it.
                    this.CalcDropDownHost.UltraCalculator.GroupSize = value;
				}
			}

			/// <summary>
            /// Determines whether the <see cref="GroupSize"/> property should be persisted in code gen.        
			/// </summary>
            /// <returns>True if property contents are different than the default setting.</returns>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public bool ShouldSerializeGroupSize()
			{
                return this.CalcDropDownHost.UltraCalculator.ShouldSerializeGroupSize();
			}

			/// <summary>
            /// Resets the <see cref="GroupSize"/> property to its default contents.
			/// </summary>
			[EditorBrowsable(EditorBrowsableState.Never)]
			public void ResetGroupSize()
			{
                this.CalcDropDownHost.UltraCalculator.ResetGroupSize();
			}

			#endregion Property: GroupSize

            #region Property: Buttons

        /// <summary>
        /// Returns a reference to a CalculatorButtonCollection which contains all the calculator buttons associated 
        /// with this instance of UltraCalculatorDropDown
        /// </summary>
        /// <remarks>
        /// <p class="body">Each item in a CalculatorButtonCollection is a separate calculator button which 
        /// contains properties that affec both placement and appearance/behavior of individual calculator buttons.</p>
        /// <p class="note"><b>Note:</b> The <b>CalculatorShowCustomButtons</b> property must be True for these buttons to 
        /// be visible.</p>
        /// </remarks>
        /// <seealso cref="CalculatorShowCustomButtons"/>
        /// <seealso cref="CalculatorButtonCollection"/> <seealso cref="CalculatorButton"/>
        /// <seealso cref="CalculatorButtonsPanel"/>
        [
			LocalizedDescription("LDR_UltraCalculatorDropDown_P_Buttons"),
            LocalizedCategory("LC_Appearance"),
            DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
        ]
        public CalculatorButtonCollection Buttons
        {
            // Returns the calculator's own collection, so buttons added here are the ones it
            // shows. There is no setter, so the designer serializes the collection item by item
            // through Content visibility.
            get { return this.CalcDropDownHost.UltraCalculator.Buttons; }
        }
        #endregion Property: Buttons
    
			#region Property: BorderStyle

			/// <summary>
			/// Returns or sets the border style.
			/// </summary>
			[
			LocalizedDescription("LDR_UltraCalculatorDropDown_P_BorderStyle"),
			LocalizedCategory("LC_Appearance")
			]
			public UIElementBorderStyle BorderStyle
			{
				get { return this.borderStyle; }
				set
				{
					// Assigning the current value is ignored, so no notification fires. Unlike
					// ResetBorderStyle, the setter does not dirty the child elements itself.
					if (value != this.borderStyle)
					{
						this.borderStyle = value;
						this.NotifyPropChange(ColorPickerEditorPropertyIds.BorderStyle);
					}
				}
			}

			#endregion Property: BorderStyle
       
			#region IsInputKey

			/// <summary>
			/// Overridden.
			/// </summary>
			/// <param name="keyData"></param>
			/// <returns></returns>
			protected override bool IsInputKey(Keys keyData)
			{
                // Tab and Shift+Tab are processed by the control
                if ( keyData == Keys.Tab || keyData == (Keys.Tab|Keys.Shift) )                
                    return true;

				// Every other key is judged by the editor, so keys the editor wants are delivered
				// to the control instead of being taken by form-level key processing.
				return this.CalcDropDownEditor.IsInputKey(keyData);
			}

			#endregion IsInputKey

            #region Property: CalculatorMemoryDisplayText

            /// <summary>
            /// Gets or sets the text that will appear in the memory display portion of the calculator (MC | MR | MS etc).
            /// </summary>
            [
                LocalizedDescription("LDR_UltraCalculatorDropDown_P_CalculatorMemoryText"),
                LocalizedCategory("LC_Appearance")
            ]
            public string CalculatorMemoryDisplayText
            {
                // Stored only on the calculator; reading it builds the host if needed.
                get { return this.CalcDropDownHost.UltraCalculator.MemoryDisplayText; }
                set { this.CalcDropDownHost.UltraCalculator.MemoryDisplayText = value; }
            }

            #endregion Property: CalculatorMemoryDisplayText

            #region Property: Dropdownsize

            /// <summary>
            /// Gets or sets the size of the control's drop-down portion.
            /// </summary>
            /// <remarks>
            /// <p class="body">This property is used in conjunction with the standard 'Width' and 'Height' properties that control the visual size of a control at 
            /// design time. While the standard Size properties determine the part of the control that is actually visible on the form, the drop-down portion of the 
            /// calculator is hidden until actuall in use in the app, thus the need for a separate property to affect its visual size (the dropdown is probably 
            /// larger than the visible control by default).</p>
            /// <p class="body">When using hte property at design-time (via the properties window) users are free to enter any values representing X and Y 
            /// dimensions in pixles but the effect will not be visible since the drop-down calculator is hidden until an instance
            /// of the control is executed (and the drop-down portion is shown).</p>
            /// <p class="note"><b>Note:</b> Any values entered for this property are immediately applied to the drop-down portion of the calculator but will NOT alter the 
            /// visible size of the instance at design-time. </p>
            /// </remarks>
            [ 
                LocalizedDescription("LD_UltraCalculatorDropDown_P_DropDownSize"),
                LocalizedCategory("LC_Behavior")            
            ]
            public Size DropDownSize
            {
                get { return this.dropDownSize; }
                set
                {
                    // Only the field changes. CalcDropDownHost applies the size the next time the
                    // host is read, and the control's own Width and Height stay as they are.
                    this.dropDownSize = value;
                }
            }

            #endregion Property: Dropdownsize

            #region Property: AutoCloseUpOnEquals

            /// <summary>
            /// Gets or sets whether the drop-down calculator will close when the user 
            /// clicks the equals button.
            /// </summary>
            /// <remarks>When this property is True clicking the Equal button will close 
            /// the drop-down and update the value in the main part of the calculator control
            /// to match the calculation just performed.</remarks>
            [ 
                LocalizedDescription("LD_UltraCalculatorDropDown_P_AutoCloseUpOnEquals"),
                LocalizedCategory("LC_Behavior"),
            ]
            public bool AutoCloseUpOnEquals
            {
                // Plain flag backed by a field; its reset value is false.
                get { return this.autoCloseUpOnEquals; }
                set { this.autoCloseUpOnEquals = value; }
            }

            #endregion Property: AutoCloseUpOnEquals

            #region Property: HasCalculationErrorOccured

            	/// <summary>
				/// Gets a value indicating wheter an error occured during calculation.
	            /// </summary>
                [Browsable(false)]
                [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
                protected bool HasCalculationErrorOccured
                {
                    // Protected pass-through, so only subclasses can ask the calculator whether
                    // its last calculation hit an error.
                    get { return this.CalcDropDownHost.UltraCalculator.HasCalculationErrorOccured; }
                }

			#endregion  Property: HasCalculationErrorOccured

            #region Property: CalculatorDisplayValue

            /// <summary>
            /// Gets a value that returns whatever is currently displayed in the calculator display window.
            /// </summary>
            /// <remarks>
            /// <p class="body">This property will remain set at 0 until a user inputs a number into the control as either a result of 
            /// user interaction, or by the use of <see cref="UltraCalculatorDropDown.PushButton">PushButton</see> method.</p>
            /// </remarks>
            [
                LocalizedDescription("LDR_UltraCalculatorDropDown_P_CalculatorDisplayValue"),
                LocalizedCategory("LC_Appearance"),
                Browsable(false)
            ]
            public decimal CalculatorDisplayValue
            {
                // Read live from the calculator. CloseUp(false) copies this value into the editor
                // before closing.
                get { return this.CalcDropDownHost.UltraCalculator.DisplayValue; }
            }

            #endregion Property: CalculatorDisplayValue

            #region Property: CalculatorShowCustomButtons

            /// <summary>
            /// Gets or sets whether any <see cref="CalculatorButtonCollection"/>
            ///  are displayed in the drop-down calculator.
            /// </summary>
            [
                LocalizedDescription("LDR_UltraCalculatorDropDown_P_CalculatorShowCustomButtons"),
                LocalizedCategory("LC_Appearance"),
            ]
            public bool CalculatorShowCustomButtons
            {
                // Pass-through. The buttons in the Buttons collection only show when this is true.
                get { return this.CalcDropDownHost.UltraCalculator.ShowCustomButtons; }
                set { this.CalcDropDownHost.UltraCalculator.ShowCustomButtons = value; }
            }

            #endregion Property: CalculatorShowCustomButtons

            #region Property: CalculatorShowMemoryButtons

            /// <summary>
            /// Gets or sets whether Memory Buttons are displayed in the drop-down calculator.
            /// </summary>
            [
                LocalizedDescription("LDR_UltraCalculatorDropDown_P_CalculatorShowMemoryButtons"),
                LocalizedCategory("LC_Appearance")
            ]
            public bool CalculatorShowMemoryButtons
            {
                // Pass-through to the calculator's memory button visibility.
                get { return this.CalcDropDownHost.UltraCalculator.ShowMemoryButtons; }
                set { this.CalcDropDownHost.UltraCalculator.ShowMemoryButtons = value; }
            }

            #endregion Property: CalculatorShowMemoryButtons

            #region OwnerInfo
            #region IProvidesEmbeddalbeEditor

			/// <summary>
			/// Called when the embedded editor is left. Exits edit mode if the
			/// editor is in edit mode.
			/// </summary>
			/// <param name="editor">Embeddable editor that was left</param>
			public void OnLeaveEditor(EmbeddableEditorBase editor)
			{
				// Edit mode is checked on the CalcDropDownEditor instance, and the exit goes
				// through that same instance, with both arguments true.
				// Afterwards the child elements are dirtied so the field is laid out again.
				if (this.CalcDropDownEditor.IsInEditMode)
				{
					this.CalcDropDownEditor.ExitEditMode(true, true);
					this.ControlUIElement.DirtyChildElements();
				}
			}
            #endregion IProvidesEmbeddalbeEditor
            #region IProvidesEmbeddableEditorOwner

            /// <summary>
            /// Provides owner information to the CalcDropDownEditor.
            /// </summary>
            [ EditorBrowsable( EditorBrowsableState.Never ), Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
            internal EmbeddableEditorOwnerBase OwnerInfo
            {
                get
                {
                    // Created once and then shared: the Editor property passes it to its editor,
                    // and OnEditorKeyDown raises the owner's KeyDown through it.
                    if ( null == this.ownerInfo )
                        this.ownerInfo = new UltraCalculatorDropDownOwnerInfo( this );

                    return this.ownerInfo;
                }
            }

            /// <summary>
            /// Returns an editor for the CalcDropDown.
            /// </summary>
            [ EditorBrowsable( EditorBrowsableState.Never ), Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
            public EmbeddableEditorBase Editor
            {
                get
                {
                    // Built on first read with the owner info. It is a separate instance from the
                    // one CalcDropDownEditor returns.
                    if ( null == this.editor )
                        this.editor = new CalcDropDownEditor( this.OwnerInfo, this );

                    return this.editor;
                }
            }
            #endregion IProvidesEmbeddableEditorOwner
            #endregion OwnerInfo
        #endregion Base Class Overrides

        #region Property: SubObjectPropChangeHandle

        protected Infragistics.Shared.SubObjectPropChangeEventHandler SubObjectPropChangeHandler
        {
            get
            {
                // Cached so every subscription uses the same delegate instance, which an
                // unsubscription would have to match.
                if (this.subObjectPropChangeHandler == null)
                    this.subObjectPropChangeHandler = new Infragistics.Shared.SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged);

                return this.subObjectPropChangeHandler;
            }
        }

        #endregion Property: SubObjectPropChangeHandle

        #region OnSubObjectPropChanged
        // If a subobject prop has changed then call NotifyPropChange
        // with PropertyID.Appearance so appearance changes get properly
        // propogated.
        //
        protected void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
        {
            // Nothing happens before the control is created, not even the notification.
            // OnCreateControl works out the height once creation happens, so earlier changes need
            // no work here.
            if (this.Created)
            {
                // These appearance changes may affect the height of the control
                if ((AppearancePropIds)propChangeInfo.PropId == AppearancePropIds.FontData ||
                    (AppearancePropIds)propChangeInfo.PropId == AppearancePropIds.Image)
                    UpdateControlBaseHeight();

                // The id is always Appearance whatever the source, so changes to the field
                // appearance and the button appearance reach listeners in the same way.
                PropertyID id = PropertyID.Appearance;

                // Use object identity only (ambiguous overload with ==)                
                if (this.HasAppearance &&
                  (Object)propChangeInfo.Source == (Object)this.calculatorAppearance.RootAppearance)
                {
                    // Mark all child elements dirty instead of just resizing them since
                    // the appearance changes may affect metrics of ui elements.
                    //
                    this.ControlUIElement.DirtyChildElements();
                }
                else if (this.HasButtonAppearance &&
                    (Object)propChangeInfo.Source == (Object)this.buttonAppearance.RootAppearance)
                {
                    // Mark all child elements dirty instead of just resizing them since
                    // the appearance changes may affect metrics of ui elements.
                    //
                    this.ControlUIElement.DirtyChildElements();
                }

                // The incoming change info is passed along with the Appearance id.
                this.NotifyPropChange(id, propChangeInfo);
            }
        }

        #endregion OnSubObjectPropChanged

		/// <summary>Closes the drop-down calculator being dispalyed by the UltraCalculatorDropDown
        /// control. If no drop-down calculator is being one, this method has no effect.
		/// </summary>
        /// <param name="cancel">True = cancel calculations performed since last changes were made
		/// to the actual value of the usercontrol; false = retain the changes made.</param>
		public void CloseUp(bool cancel)
		{
			// With cancel false, the calculator's current display value becomes the editor's value
			// before closing. With cancel true, the editor keeps the value it had, and the
			// calculator's result is not copied.
			if (!cancel)
				this.CalcDropDownEditor.Value = this.CalcDropDownHost.UltraCalculator.DisplayValue;

			// Closing is delegated to the editor in both cases; the editor decides what happens
			// when nothing is dropped down.
			this.CalcDropDownEditor.CloseUp();

        }

		/// <summary>
		/// Closes up the drop-down portion of the UltraCalcualtorDropDown control. If 
        /// there is currently no drop-down calculator open, the method has no effect.
		/// </summary>
		public void CloseUp()
		{
			// The parameterless form always commits the displayed result and never cancels.
			this.CloseUp(false);
		}

		/// <summary>
		/// Simulates a button press in the calculator's user interface. Equivalent to the user typing a 
        /// value into the numeric display area, or clicking a button in the visible display of the drop-down
        /// calculator. The method may be used whether or not the calculator is in a drop-down state.
		/// </summary>
        /// <param name="key">A string value representing the button that will be pressed. Values for 
        /// keys can be delivered by walking the <see cref="UltraCalculatorDropDown.Buttons">collection</see>.</param>
		/// <remarks>
		/// <seealso cref="UltraCalculatorDropDown.BeforeActionButtonPressed"/><seealso cref="UltraCalculatorDropDown.AfterActionButtonPressed"/>
		/// </remarks>
		public void PushButton(string key)
		{
            // Goes straight to the calculator, not through the editor, so it works whether or not
            // the drop-down is showing.
            this.CalcDropDownHost.UltraCalculator.PushButton(key);
		}

		/// <summary>
		/// Shows the drop-down calculator associated with this control.
		/// </summary>
		public void DropDown()
		{
			// Showing is left to the editor. The internal Raise* methods below let other types in
			// the assembly fire the public drop-down events.
			this.CalcDropDownEditor.DropDown();
		}

		internal void RaiseAfterCloseUp()
		{
			// A new EventArgs is made each time, and nothing is raised when no handler is
			// attached.
			if (null != this.afterCloseUpEventHandler)
				this.afterCloseUpEventHandler(this, new EventArgs());
		}

		internal void RaiseAfterDropDown()
		{
			if (null != this.afterDropDownEventHandler)
				this.afterDropDownEventHandler(this, new EventArgs());
		}

		internal bool RaiseBeforeDropDown()
		{
			// Cancel starts out false, so with no subscribers this returns false. A true return
			// means some handler set Cancel.
			CancelEventArgs e = new CancelEventArgs();

			// raises BeforeDropDown event
			if (null != this.dropDownEventHandler)
				this.dropDownEventHandler(this, e);

			return e.Cancel;
		}


    /// <summary>
    /// Returns whether the drop-down calculator associated with the control is currently visible.
    /// </summary>
    /// <value>True if the drop-down calculator is visible; otherwise returns false.</value>
    [Browsable(false)]
    public bool IsDroppedDown
    {
        // Reads the state of the CalcDropDownEditor, creating that editor if needed.
        get { return this.CalcDropDownEditor.IsDroppedDown;}
    }

    /// <summary>
    /// Pushes the Clear button in the calculator.
    /// </summary>
    public void CalculatorClear()
    {
        // Like the other Calculator* methods, this acts on the calculator through the host, so it
        // works without the drop-down being open.
        this.CalcDropDownHost.UltraCalculator.Clear();
    }

    /// <summary>
    /// Pushes the Clear Entry button in the calculator.
    /// </summary>
    public void CalculatorClearEntry()
    {
        this.CalcDropDownHost.UltraCalculator.ClearEntry();
    }

    /// <summary>
    /// Pushes the BackSpace button in the calculator.
    /// </summary>
    public void CalculatorBackspace()
    {
        this.CalcDropDownHost.UltraCalculator.BackSpace();
    }

    /// <summary>
    /// Adds the display value to the memory variable of the touch calculator.
    /// </summary>
    public void CalculatorMemoryAdd()
    {
        // This overload adds the current display value to memory; the overload that takes a number
        // adds that amount instead.
        this.CalcDropDownHost.UltraCalculator.MemoryAdd();
    }

    /// <summary>
    /// Adds a value to the memory variable of the touch calculator.
    /// </summary>
    /// <param name="number">Value to add to the memory variable.</param>
    public void CalculatorMemoryAdd( decimal number )
    {
        // Adds the given amount to memory, whatever the display currently shows.
        this.CalcDropDownHost.UltraCalculator.MemoryAdd( number );
    }

    /// <summary>
    /// Recalls the value currently held in memory.
    /// </summary>
    public void CalculatorMemoryRecall()
    {
        this.CalcDropDownHost.UltraCalculator.MemoryRecall();
    }

    /// <summary>
    /// Sets the memory variable to the value currently displayed by the touch calculator.
    /// </summary>
    public void CalculatorMemoryStore()
    {
        // Stores the current display value; the overload with a number stores that value instead.
        this.CalcDropDownHost.UltraCalculator.MemoryStore();
    }

    /// <summary>
    /// Sets the memory variable to a default value.
    /// </summary>
    /// <param name="number">Value to set as the memory variable.</param>
    public void CalculatorMemoryStore( decimal number )
    {
        // Replaces memory with the given number.
        this.CalcDropDownHost.UltraCalculator.MemoryStore( number );
    }

    /// <summary>
    /// Clears the memory variable of the touch calculator.
    /// </summary>
    public void CalculatorMemoryClear()
    {
        // Forwarded to the calculator; the display value is not part of the call.
        this.CalcDropDownHost.UltraCalculator.MemoryClear();
    }


        #region About

        /// <summary>
        /// This property can be used to view information about this control.
        /// </summary>
        /// <remarks>
        /// <p class="body">Clicking the ellipsis button will launch a custom About dialog containing copyright, version and contact information.</p>
        /// <p class="body">The information is stored in an internal resource, and cannot be modified by developers.</p>
        /// </remarks>
        [
        DesignOnly( true ),
        ParenthesizePropertyName( true ),
        LocalizedDescription("LD_UltraCalculatorDropDown_P_About"),
        Editor( typeof( AboutDialogEditor ), typeof( UITypeEditor ) ),
        LocalizedCategory( "LC_Design" ),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        EditorBrowsable(EditorBrowsableState.Advanced)
        ]
        public object About { get { return null; } }

        #endregion //About


        /// <summary>
        /// Explicit implementation, reachable only through an IUltraLicensedComponent reference.
        /// </summary>
        UltraLicense IUltraLicensedComponent.License { get { return this.license; } }



        #region Hide some properties

        /// <summary>
        /// This property is not relevant for this control.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
        public override Image BackgroundImage
        {
            // These overrides pass straight through to the base control. Only the attributes
            // change, hiding the properties from the property grid and from IntelliSense.
            get { return base.BackgroundImage; }
            set{ base.BackgroundImage = value; }
        }

        /// <summary>
        /// This property is not relevant for this control.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
        public override Color BackColor
        {
            // Hidden here because the field's background is resolved through ResolveAppearance,
            // which falls back to white.
            get { return base.BackColor; }
            set{ base.BackColor = value; }
        }

        /// <summary>
        /// This property is not relevant for this control.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
        public override Color ForeColor
        {
            get{ return base.ForeColor; }
            set{ base.ForeColor = value; }
        }

        /// <summary>
        /// This property is not relevant for this control.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
        public override Font Font
        {
            // Still in use: UpdateControlBaseHeight starts from this Font and replaces it only
            // when the appearance carries font data.
            get{ return base.Font; }
            set{ base.Font = value; }
        }
        #endregion Hide some properties

        #region Event Invokers
    
        #region BeforeActionButtonPressed
    
        /// <summary>
        /// Invokes any event handlers registered for the <see cref="UltraCalculatorDropDown.AfterActionButtonPressed"/> event.
        /// </summary>
        /// <param name="sender">The object that sent this event.</param>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected internal virtual void OnAfterActionButtonPressed( object sender, System.EventArgs e ) 
        {
            // Returns without error when nobody is subscribed or the control is not created yet,
            // so a null e is rejected only when a handler would actually run. The sender argument
            // is ignored, and handlers always receive this control.
            if ( this.afterActionButtonPressedEventHandler == null || !this.Created )
                return;

            // The two localized resource strings become the exception's parameter name and
            // message.
            if ( e == null )
                throw new ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );

            this.afterActionButtonPressedEventHandler( this, e );
        }

        /// <summary>
        /// Invokes any event handlers registered for the <see cref="UltraCalculatorDropDown.BeforeActionButtonPressed"/> event.
        /// </summary>
        /// <param name="sender">The object that sent this event.</param>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected internal virtual void OnBeforeActionButtonPressed( object sender, Infragistics.Win.UltraWinEditors.UltraWinCalc.OnCalculateImmediateEventArgs e ) 
        {
            // Handlers get the same args object the caller passed, so any change they make to it
            // is visible to the caller once they return.
            if ( this.beforeActionButtonPressedEventHandler == null || !this.Created )
                return;

            if ( e == null )
                throw new ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );

            this.beforeActionButtonPressedEventHandler( this, e );
        }

        #endregion BeforeActionButtonPressed
        #region DefaultCalculationFail

        /// <summary>
        /// Invokes any event handlers registered for the <see cref="UltraCalculatorDropDown.DefaultCalculationFail"/> event.
        /// </summary>
        /// <param name="sender">The object that sent this event.</param>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected internal virtual void OnDefaultCalculationFail( object sender, Infragistics.Win.UltraWinEditors.UltraWinCalc.OnDefaultCalculationFailEventArgs e ) 
        {
            // The guards run in the same order as in the other invokers: the subscriber and
            // Created checks come before the null check.
            if ( this.onDefaultCalculationFailEventHandler == null || !this.Created )
                return;

            if ( e == null )
                throw new ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );

            this.onDefaultCalculationFailEventHandler( this, e );
        }

        #endregion DefaultCalculationFail

        #region BeforeCalculateImmediate
    
        /// <summary>
        /// Invokes any event handlers registered for the <see cref="UltraCalculatorDropDown.AfterCalculateImmediate"/> event.
        /// </summary>
        /// <param name="sender">The object that sent this event.</param>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected internal virtual void OnAfterCalculateImmediate( object sender, System.EventArgs e ) 
        {
            // Raised only after creation. Calculations run before the handle exists reach no
            // subscriber.
            if ( this.afterCalculateImmediateEventHandler == null || !this.Created )
                return;

            if ( e == null )
                throw new ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );

            this.afterCalculateImmediateEventHandler( this, e );
        }

        /// <summary>
        /// Invokes any event handlers registered for the <see cref="UltraCalculatorDropDown.BeforeCalculateImmediate"/> event.
        /// </summary>
        /// <param name="sender">The object that sent this event.</param>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected internal virtual void OnBeforeCalculateImmediate( object sender, Infragistics.Win.UltraWinEditors.UltraWinCalc.OnCalculateImmediateEventArgs e ) 
        {
            // Shares its delegate type and args type with OnBeforeActionButtonPressed, but uses
            // its own handler field.
            if ( this.beforeCalculateImmediateEventHandler == null || !this.Created )
                return;

            if ( e == null )
                throw new ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );

            this.beforeCalculateImmediateEventHandler( this, e );
        }

        #endregion BeforeCalculateImmediate
    

		#region BeforeButtonClicked
    
		/// <summary>
		/// Invokes any event handlers registered for the <see cref="UltraCalculatorDropDown.BeforeButtonClicked"/> event.
		/// </summary>
		/// <param name="sender">The object that sent this event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected internal virtual void OnBeforeButtonClicked( object sender, OnBeforeButtonClickedEventArgs e ) 
		{
			// Until the control is created, button clicks raise nothing here, even if handlers are
			// attached.
			if ( this.beforeButtonClickedEventHandler == null || !this.Created )
				return;

			if ( e == null )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );

			this.beforeButtonClickedEventHandler( this, e );
		}
		#endregion BeforeButtonClicked

		#region AfterCalculationComplete
    
		/// <summary>
		/// Invokes any event handlers registered for the <see cref="UltraCalculatorDropDown.AfterCalculationComplete"/> event.
		/// </summary>
		/// <param name="sender">The object that sent this event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected internal virtual void OnAfterCalculationComplete( object sender, System.EventArgs e ) 
		{
			// Plain EventArgs, so handlers get no data beyond the sender.
			if ( this.afterCalculationCompleteEventHandler == null || !this.Created )
				return;

			if ( e == null )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );

			this.afterCalculationCompleteEventHandler( this, e );
		}
		#endregion AfterCalculationComplete

        #region BeforeCalculatePending

        /// <summary>
        /// Invokes any event handlers registered for the <see cref="UltraCalculatorDropDown.BeforeCalculatePending"/> event.
        /// </summary>
        /// <param name="sender">The object that sent this event.</param>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected internal virtual void OnBeforeCalculatePending( object sender, Infragistics.Win.UltraWinEditors.UltraWinCalc.OnCalculatePendingEventArgs e ) 
        {
            // Handlers receive the caller's OnCalculatePendingEventArgs object itself, not a copy.
            if ( this.beforeCalculatePendingEventHanlder == null || !this.Created )
                return;

            if ( e == null )
                throw new ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );

            this.beforeCalculatePendingEventHanlder( this, e );
        }

        #endregion BeforeCalculatePending
    
        #region AfterCalculatePending
    
        /// <summary>
        /// Invokes any event handlers registered for the <see cref="UltraCalculatorDropDown.AfterCalculatePending"/> event.
        /// </summary>
        /// <param name="sender">The object that sent this event.</param>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected internal virtual void OnAfterCalculatePending( object sender, System.EventArgs e ) 
        {
            // Same guards as the other invokers; a missing subscriber returns before the null
            // check.
            if ( this.afterCalculatePendingEventHanlder == null || !this.Created )
                return;

            if ( e == null )
                throw new ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );

            this.afterCalculatePendingEventHanlder( this, e );
        }
        #endregion AfterCalculatePending

        #endregion Event Invokers

        #region OnCreateControl

        /// <summary>
        /// Called by the base class after the control has completely been created. Sets the control's base size.
        /// </summary>
        protected override void OnCreateControl()
        {
            // The height is fixed before base.OnCreateControl runs, so the first layout already
            // uses it.
            this.UpdateControlBaseHeight();

            base.OnCreateControl();
        }



        internal void UpdateControlBaseHeight()
        {
			// Starts from the control's Font. An appearance font, if there is one, replaces it
			// only for this measurement.
			Font font = this.Font;
			
			// Get the font from the control if necessary
			Font fontFromData = null;
			if(this.Appearance.Data.HasFontData)
			{
				// CreateFont builds a font from the appearance data on top of the base font. Only
				// this method holds it, so it is disposed at the end.
				fontFromData = this.Appearance.Data.CreateFont( font );

				// We got a new font
				if (null != fontFromData)
				{	
					font = fontFromData;
				}
			}

			int imageHeightFromAppearance = 0;
			// The appearance image, if any, competes with the text height below. With no image its
			// height counts as 0.
			Image image = this.Appearance.Data.GetImage(null);

			// Take the largest of the text or image height
			if (null != image)
				imageHeightFromAppearance = image.Height + 2; 

            // Get the height
			int textHeightAltReg;
			using (Graphics graphics = this.CreateGraphics())
			{
				// Only the height of the measured sample string is used.
				textHeightAltReg = graphics.MeasureString("Wj", font).ToSize().Height;
			}
			
			// Adds 4 pixels of padding, then takes the larger of the text and image heights.
			// Example: text measuring 13 gives 17, a 16-pixel image gives 18, so the result is 18.
			textHeightAltReg = 4 + textHeightAltReg;
			textHeightAltReg = Math.Max(textHeightAltReg, imageHeightFromAppearance);

			// Add the border sizes into the control height
			UIElementBorderWidths borderSize = DrawUtility.CalculateBorderWidths(this.BorderStyleResolved, Border3DSide.All, this.calcDropDownDropDownUIElement);						    
			// Border widths come from the resolved style, so Default is measured as Inset.
			// Continuing the example, with top and bottom borders of 2 each the control height is
			// 22.
			int controlHeight = textHeightAltReg + borderSize.Bottom + borderSize.Top;

            // Call SetBounds instead of explicity setting a new value for the Bounds
            // because it forces a new paint on the next pass
            this.SetBounds(this.Left, this.Top, this.Width, controlHeight);

			// Dispose the font created from the appearance
			if (fontFromData != null)
				fontFromData.Dispose();
        }

        #endregion OnCreateControl

    #region Props

    #region PublicPropOverrides
		
			#region CaclulatorDropDownStyle

	/// <summary>
	/// Returns or sets the type of drop-down calcualtor that is shown when input is focused.
	/// </summary>
	[
	LocalizedDescription("LDR_UltraCalculator_P_CaclulatorDropDownStyle"),
	LocalizedCategory("LC_Appearance")
	]
	public CaclulatorDropDownStyle CaclulatorDropDownStyle
	{
		get
		{
			// Returns the stored style; there is no notification path for this property.
			return this.caclulatorDropDownStyle;
		}
		set
		{
			// Stores the value only; nothing is repainted or notified.
			this.caclulatorDropDownStyle = value;
		}
	}

	/// <summary>
	/// Resets the <see cref="CaclulatorDropDownStyle"/> property to its default contents.
	/// </summary>
	[EditorBrowsable(EditorBrowsableState.Never)]
	public void ResetCaclulatorDropDownStyle()
	{
        // Goes back to the ResetToZero default held in the constant.
        this.caclulatorDropDownStyle = UltraCalculatorDropDown.DEFAULT_CALCULATOR_DROP_DOWN_STYLE;
	}

	/// <summary>
	/// Determines whether the <see cref="CaclulatorDropDownStyle"/> property should be persisted in code gen.        
	/// </summary>
	/// <returns>True if property contents are different than the default setting.</returns>
	[EditorBrowsable(EditorBrowsableState.Never)]
	protected bool ShouldSerializeCaclulatorDropDownStyle()
	{
		// Serialized only when the style differs from the constant.
		return this.CaclulatorDropDownStyle != UltraCalculatorDropDown.DEFAULT_CALCULATOR_DROP_DOWN_STYLE;
    }

			#endregion CaclulatorDropDownStyle

        #region Text

			/// <summary>
			/// Returns or sets the attached string.
			/// </summary>
			[
			LocalizedDescription("LDR_UltraCalculator_P_Text"),
			LocalizedCategory("LC_Appearance"),
			RefreshProperties(RefreshProperties.All)
			]
			[Browsable(false)]
        public override string Text
			{
				get
				{
					// Pass-through to the base Text. It is hidden from the grid, and
					// RefreshProperties.All makes the grid refresh every property when it changes.
					return base.Text;
				}
				set
				{
                // Stored by the base control; this override adds no handling of its own.
                base.Text = value;
            }
        }
        #endregion Text
    #endregion PublicPropOverrides
    
    #endregion Props

	
        internal bool IsInputKeyInternal(System.Windows.Forms.Keys keyData)
        {
            // Lets other types in the assembly query the protected IsInputKey, including its Tab
            // rule.
            return this.IsInputKey(keyData);
        }

        #region IProvidesUIElement Members

        public UIElement UIElement
        {
            // Returns the root element, created on demand through ControlUIElement.
            get { return this.ControlUIElement; }
        }

        #endregion

        private void calcDropDownEditor_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Replays the editor's KeyPress through this control, using the same args object, so
            // this control's KeyPress subscribers see keys typed into the editor.
            this.OnKeyPress(e);
        }

        private void calcDropDownEditor_KeyUp(object sender, KeyEventArgs e)
        {
            // Same forwarding for KeyUp. KeyDown instead goes through OnEditorKeyDown, which also
            // handles Tab navigation.
            this.OnKeyUp(e);
        }


    }
}
