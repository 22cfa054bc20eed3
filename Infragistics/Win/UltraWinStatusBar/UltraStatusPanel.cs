/*
 * Models one status bar panel. It stores settings such as text, width, style, border, padding and
 * format strings, and `DisplayText` turns them into the text shown by switching on the style: the
 * clock, progress, a key toggle, a marquee, or live caret and mouse positions. For the caret and
 * mouse styles it subscribes to the hosted `Control`'s selection, resize and mouse events, builds
 * text from placeholder formats and pushes it through `SetStatusText`, which repaints the panel's
 * element. Auto sizing caches measured image and text sizes, and for changing styles it measures
 * the widest sample text so the width stays steady; property changes clear those caches and report
 * through `NotifyPropChange`. The owning bar must be bound through `InitControl` before appearance
 * resolution, layout and events reach it, and the nested type converter lets the designer persist
 * a panel through its parameterless constructor.
 */
using System;
using System.Text;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.ComponentModel;
using Infragistics.Win.UltraWinProgressBar;
using System.Security.Permissions;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UIElementDrawing;
using System.ComponentModel.Design.Serialization;
using System.Reflection;
using System.Globalization;
using System.Collections;

namespace Infragistics.Win.UltraWinStatusBar
{
    /// <summary>
    /// The object that controls the appearance and behavior of a single panel in the status bar.
    /// </summary>
    [TypeConverter( typeof( UltraStatusPanel.UltraStatusPanelTypeConverter ) )]
	public partial class UltraStatusPanel : KeyedSubObjectBase
	{
		#region Constants

		private const string DEFAULT_TEXT = "";
		private const int DEFAULT_WIDTH = 100;
		private const int DEFAULT_MIN_WIDTH = 10;
		private const PanelSizingMode DEFAULT_SIZING_MODE = PanelSizingMode.Fixed;
		/// <summary>
		/// The `[X]` and `[Y]` tokens are replaced with mouse coordinates, so with the comma
		/// between them a point at 11,231 shows as "11,231".
		/// </summary>
		private const string DEFAULT_CURSOR_POSITION_FORMAT = "[X]" + "," + "[Y]";
		private const string DEFAULT_X_TEXT = "[X]";
		private const string DEFAULT_Y_TEXT = "[Y]";
		/// <summary>
		/// Replaced with the hosted control's `Width` and `Height`, but only when a control is set;
		/// otherwise these tokens stay in the text as written.
		/// </summary>
		private const string PLACEHOLDER_X_TEXT = "[Width]";
		private const string PLACEHOLDER_Y_TEXT = "[Height]";
		/// <summary>
		/// No token occurs inside another token's bracketed form: "[Line]" does not appear in
		/// "[LineCount]", and "[Char]" does not appear in "[CharCount]". BuildCaretText can
		/// therefore replace them in any order.
		/// </summary>
		private const string DEFAULT_LINE_TEXT = "[Line]";
		private const string DEFAULT_CHAR_TEXT = "[Char]";
		private const string DEFAULT_LINE_COUNT_TEXT = "[LineCount]";
		private const string DEFAULT_CHAR_COUNT_TEXT = "[CharCount]";
		private const string DEFAULT_CHARACTER_POSITION_FORMAT = "Ln " + DEFAULT_LINE_TEXT + "\tCh " + DEFAULT_CHAR_TEXT;

		#endregion //Constants
    
		#region Member Variables

        /// <summary>
        /// Set by `InitControl`. While it is null the panel stands alone, so appearance resolution,
        /// element lookup and event firing fall back to local values or are skipped.
        /// </summary>
        private UltraStatusBar owningControl;

        /// <summary>
        /// Created lazily by the `Appearance` accessors, which also hook its change event so that
        /// appearance edits arrive in `OnSubObjectPropChanged`.
        /// </summary>
        private AppearanceHolder appearanceHolder = null;

        private string text;
        private int width;
		private int minWidth;
        private string toolTipText;
        private PanelStyle style;
		private UIElementBorderStyle borderStyle;
		private PanelSizingMode sizingMode;
		private bool enabled;
        private bool visible;
        private Control   control;
		private UltraStatusPanelsCollection owningCollection;
		/// <summary>
		/// Measured sizes used for auto sizing. `Size.Empty` means "not measured yet":
		/// `InitializeCaches` fills an empty cache and the Invalidate methods reset it to that
		/// value.
		/// </summary>
		private Size sizeCache_DisplayText;
		private Size sizeCache_Image;
		/// <summary>
		/// Delegate fields created once by the handler properties, so the same instance that
		/// subscribes to the hosted control is the one later removed.
		/// </summary>
		private MouseEventHandler mouseMoveHandler;
		private EventHandler resizeHandler;
        private EventHandler  selectionChangedHandler;
		/// <summary>
		/// Format strings read directly by the text builders; null and empty both mean the built-in
		/// format is used.
		/// </summary>
		private string dateTimeFormat;
		private string cursorPositionFormat;
		private string characterPositionFormat;
        private EventHandler mouseLeaveHandler;
		/// <summary>
		/// Owned sub objects, created lazily by their properties and hooked to
		/// `SubObjectPropChangeHandler`; progress and key state info are disposed in `OnDispose`.
		/// </summary>
		private ProgressBarInfo progressBarInfo;
		private KeyStateInfo keyStateInfo;
		private Size padding;
		private bool isChecked;
		/// <summary>
		/// Live caret or mouse text set by `SetStatusText`. When it is non-empty it replaces `Text`
		/// for the position and auto status styles; null falls back to `Text`.
		/// </summary>
		private string dynamicPositionText;
		private MarqueeInfo marqueeInfo;
		private DefaultableBoolean wrapText;
		/// <summary>
		/// May be null; number and date formatting then use the current culture.
		/// </summary>
		private IFormatProvider formatInfo;

		#endregion // Member Variables

		#region Internal Methods and Properties

        #region InitControl

		/// <summary>
		/// Binds the panel to its bar. Binding again to the same bar is allowed and repeats the
		/// setup, while binding a panel already owned by a different bar throws.
		/// </summary>
		internal protected void InitControl( UltraStatusBar owningControl )
		{
            if ( this.owningControl != owningControl && ( null != this.owningControl ) )
            {
                throw new NotSupportedException( SR.GetString("LE_V2_Exception_12") );
            }

            this.owningControl = owningControl;
            // The owner's `Panels` collection becomes the collection that `Index` reads and
            // writes.
            this.owningCollection = this.owningControl.Panels;

            this.AttachControl();

			// A marquee created before the panel had a bar is restarted, and a key state panel
			// re-reads its key's toggle state so it shows the current keyboard state.
			if (null != this.marqueeInfo)
				this.marqueeInfo.Restart();

			if (null != this.keyStateInfo)
				this.keyStateInfo.Toggled = KeyStateMonitor.GetToggleState(this.keyStateInfo.Key);
		}

		#endregion //InitControl

		#region InvalidateTextSize

		/// <summary>
		/// Clears the measured text size so the next auto size pass remeasures. Only `Automatic`
		/// panels ask the control element to rebuild its children, because the other sizing modes
		/// don't take their width from the text.
		/// </summary>
		internal void InvalidateTextSize()
		{
			sizeCache_DisplayText = Size.Empty;

			if (sizingMode != PanelSizingMode.Automatic)
				return;

			UIElement uiElement = this.UIElement;

			if (uiElement != null)
				uiElement.ControlElement.DirtyChildElements(true);
		}

		#endregion //InvalidateTextSize

		#region InvalidateImageSize

		/// <summary>
		/// Same as `InvalidateTextSize`, but for the image size cache; used when the image or
		/// appearance may have changed.
		/// </summary>
		internal void InvalidateImageSize()
		{
			sizeCache_Image = Size.Empty;

			if (sizingMode != PanelSizingMode.Automatic)
				return;

			UIElement uiElement = this.UIElement;

			if (uiElement != null)
				uiElement.ControlElement.DirtyChildElements(true);
		}

		#endregion //InvalidateImageSize

		#region SetStatusText

		/// <summary>
		/// Repaints only when the text actually changes, so repeated mouse moves at the same
		/// reported position cause no invalidation. The invalidate is skipped while the element is
		/// drawing.
		/// </summary>
		internal void SetStatusText(string text)
		{
			if (this.dynamicPositionText == text)
				return;

			this.dynamicPositionText = text;

			UIElement uiElement = this.UIElement;

			if (uiElement != null && !uiElement.IsDrawing)
				uiElement.Invalidate();
		}

		#endregion //SetStatusText

		#region SetControlVisible

		/// <summary>
		/// Only `ControlContainer` panels show or hide their hosted control; other styles ignore
		/// the call.
		/// </summary>
		internal void SetControlVisible(bool visible)
		{
			if (Style == PanelStyle.ControlContainer && control != null)
				control.Visible = visible;
		}

		#endregion //SetControlVisible

		#region DetachControl

		/// <summary>
		/// Asks the bar to remove the hosted control, but only for a `ControlContainer` panel that
		/// has both a control and a bar. Called before the control or style changes, and on
		/// dispose.
		/// </summary>
		internal void DetachControl()
		{
			if (Style == PanelStyle.ControlContainer && control != null && this.UltraStatusBar != null)
                this.UltraStatusBar.RemoveControl(control, this.UltraStatusBar);
		}

		#endregion //DetachControl

		#region AttachControl

		internal void AttachControl()
		{
			if (Style == PanelStyle.ControlContainer && control != null && this.UltraStatusBar != null)
				this.UltraStatusBar.Controls.Add(control);
		}

		#endregion //AttachControl

		#region OnSubObjectPropChanged
		/// <summary>
		/// Routes change notices from owned sub objects. Appearance edits clear both size caches
		/// because font or image may differ. Key state edits re-read the toggle state, since the
		/// key itself may have changed. Each notice is then passed on under the panel's own
		/// property id.
		/// </summary>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
		{
			if (this.HasAppearance && propChangeInfo.Source == this.appearanceHolder.RootAppearance)
			{
				this.InvalidateImageSize();
				this.InvalidateTextSize();
				this.NotifyPropChange(StatusBarPropertyIds.Appearance, propChangeInfo);
			}
			else if (this.progressBarInfo == propChangeInfo.Source)
			{
				this.NotifyPropChange(StatusBarPropertyIds.ProgressBarInfo, propChangeInfo);
			}
			else if (this.keyStateInfo == propChangeInfo.Source)
			{
				this.keyStateInfo.Toggled = KeyStateMonitor.GetToggleState(this.keyStateInfo.Key);
				this.NotifyPropChange(StatusBarPropertyIds.KeyStateInfo, propChangeInfo);
			}
			// The base handler runs for every source, including sources not matched above.
			base.OnSubObjectPropChanged(propChangeInfo);
		}
		#endregion //OnSubObjectPropChanged

		#region OnDispose
		/// <summary>
		/// Called when the object is getting disposed.
		/// </summary>
		protected override void OnDispose()
		{
            // Caret or mouse event hooks are removed first, while `style` and `control` still hold
            // the values `InEditModeDispose` switches on. Only then is the control removed from
            // the bar and dropped.
            this.InEditModeDispose();
            this.DetachControl();
            this.control = null;

			if (this.HasAppearance)
			{
                // Each owned sub object is unhooked before it is dropped, so later changes to it
                // no longer reach this panel.
                this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
                this.appearanceHolder = null;
			}

			if (this.progressBarInfo != null)
			{
				this.progressBarInfo.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.progressBarInfo.Dispose();
				this.progressBarInfo = null;
			}
			
			if (this.keyStateInfo != null)
			{
				this.keyStateInfo.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.keyStateInfo.Dispose();
				this.keyStateInfo = null;
			}

			// The base disposal runs last, after every owned object has been released.
			base.OnDispose();
		}
		#endregion //OnDispose

        #region InEdtiMode
        /// <summary>
        /// Hooks the hosted control's events for the current style, except in design mode. A
        /// `CharacterPosition` panel needs a `RichTextBox` and listens for selection changes and
        /// resizes; a `CursorPosition` panel listens for mouse move and mouse leave on any control.
        /// </summary>
        private void InEditModeInitialize()
        {
            if (this.owningControl != null &&
                this.owningControl.IsDesignMode)
                return;

            if ( this.control == null )
                return;

            switch ( this.style )
            {
                case PanelStyle.CharacterPosition:
                    if ( this.control is RichTextBox )
                    {
                        ((RichTextBox)this.control).SelectionChanged += this.SelectionChangedHandler;
                        // Fills the panel with the current caret position right away instead of
                        // waiting for the first selection change.
                        this.OnSelectionChanged( this.control, EventArgs.Empty );
						this.control.Resize += this.ResizeHandler;
                    }
                    break;
                case PanelStyle.CursorPosition:
                    if (this.control !=  null)
                    {
                        this.control.MouseMove += this.MouseMoveHandler;
                        this.control.MouseLeave += this.MouseLeaveHandler;
                    }
                break;
            }

        }

        /// <summary>
        /// Mirror of `InEditModeInitialize`. It must run while `style` and `control` still hold the
        /// values used when the events were hooked, so the same handlers are removed from the same
        /// control.
        /// </summary>
        private void InEditModeDispose()
        {
            if (this.owningControl != null &&
                this.owningControl.IsDesignMode)
                return;

            if (this.control == null)
                return;

            switch (this.style)
            {
                case PanelStyle.CharacterPosition:
                    if (this.control is RichTextBox)
                    {
                        ((RichTextBox)this.control).SelectionChanged -= this.SelectionChangedHandler;
						this.control.Resize -= this.ResizeHandler;
                    }
                    break;
                case PanelStyle.CursorPosition:
                    if (this.control != null)
                    {
                        this.control.MouseMove -= this.MouseMoveHandler;
                        this.control.MouseLeave -= this.MouseLeaveHandler;
                    }
                    break;
            }
        }

		/// <summary>
		/// With word wrap on, a resize can rewrap lines and shift line numbers without any
		/// selection change, so the position is rebuilt. Without word wrap, resizing can't change
		/// it and is ignored.
		/// </summary>
		private void OnControlResize(object sender, EventArgs e)
		{
			RichTextBox rtb = sender as RichTextBox;

			if (rtb == null || false == rtb.WordWrap)
				return;

			this.OnSelectionChanged(rtb, EventArgs.Empty);
		}

        private void OnSelectionChanged( object sender, EventArgs e )
        {
            if (sender is RichTextBox)
            {
                this.OnSelectionChanged((RichTextBox)sender);
            }
        }

        private void OnSelectionChanged( RichTextBox box )
        {
            if ( null == box )
            {
                return;
            }

            try
            {   
                int charPos = 1;
                int linePos = 1;
   
                // Account for control chars and selection length.
                int line_Index = box.SelectionStart + box.SelectionLength;
                string[] lines = box.Lines;
      
                if ( line_Index > 0 )
                {
                    linePos = box.GetLineFromCharIndex( line_Index );
                    Point pt = box.GetPositionFromCharIndex( line_Index );
                    int lineStart = box.GetCharIndexFromPosition( new Point ( 0, pt.Y ) );
                    charPos = line_Index - lineStart;

                    // An empty box, or a caret on an empty line, reports column 1; otherwise the
                    // zero-based distance is turned into a 1-based column.
                    if ( lines == null || lines.Length == 0 || ( linePos < lines.Length && lines[ linePos ].Length == 0 ) )
                    {
                        charPos = 1;
                    }
                    else
                    {
                        charPos++;
                    }

                    // Converts the zero-based line index to the 1-based line shown to the user.
                    linePos++;
                }

                // Passes the column, the line, the selection end offset and the line count to the
                // format builder.
                this.SetStatusText(this.GetText(charPos, linePos, line_Index, CountLines(box)));
            }
            catch (Exception)
            {
            }
        }

		/// <summary>
		/// Counts lines as the box displays them. Without word wrap it returns the number of
		/// entries in `Lines`. With word wrap it sums each line's length plus one for its break and
		/// asks which display line holds that offset, adding one to turn the zero-based index into
		/// a count; lines "abc" and "de" give offset 4+3=7. A null box or null `Lines` gives 0.
		/// </summary>
		internal static int CountLines(RichTextBox box)
		{
			if (null == box)
				return 0;

			string [] lines = box.Lines;

			if (null == lines)
				return 0;

			if (false == box.WordWrap)
				return lines.Length;

			int totalCharCount = 0;
			foreach (string s in lines)
				totalCharCount += s.Length + 1;

			int lineCount = box.GetLineFromCharIndex( totalCharCount ) + 1;
			return lineCount;
		}

        #endregion // InEditMode

        #region InNotEditMode

        /// <summary>
        /// Clearing the dynamic text makes `DisplayText` fall back to the panel's `Text` once the
        /// mouse leaves the control.
        /// </summary>
        private void OnMouseLeave(object sender, EventArgs e)
        {
            this.SetStatusText(null);
        }

		/// <summary>
		/// Shows the pointer position, in the control's client coordinates, while it lies inside
		/// the control's `DisplayRectangle`. Outside that rectangle, or with no control, the status
		/// text is cleared.
		/// </summary>
		private void OnMouseMove(object sender, MouseEventArgs e)
		{
            Point mousePoint = new Point( e.X, e.Y );

            if (null != this.control)
            {
                if (this.control.DisplayRectangle.Contains( mousePoint ) )
                {      
                    this.SetStatusText(this.GetText(mousePoint.X, mousePoint.Y));
                    return;
                }
            }

            this.SetStatusText(null);
        }
        #endregion // InNotEditMode
         
        #region String Building
        /// <summary>
        /// A custom `DateTimeFormat` takes precedence. An empty format, or one that makes
        /// `ToString` throw, falls back to the short date pattern "d" for `Date` panels and the
        /// short time pattern "t" for every other style. A null `FormatInfo` means the current
        /// culture is used.
        /// </summary>
        internal string FormatDateTime(DateTime dateTime)
		{
            if (this.DateTimeFormat != null && this.DateTimeFormat.Length > 0)
            {
                try
                {
                    return dateTime.ToString( this.DateTimeFormat, this.FormatInfo );
                }
                catch
                {
                }
            }

            if (this.style == PanelStyle.Date)
            {
                return dateTime.ToString( "d", this.FormatInfo );
            }
            else
            {
                return dateTime.ToString( "t", this.FormatInfo );
            }
        }

        /// <summary>
        /// Tries the `CharacterPositionFormat` field first, so a null or empty format counts as
        /// unset. If the format is unset or building the text throws, the default "Ln [Line]\tCh
        /// [Char]" format is used.
        /// </summary>
        private string GetText( int charPos, int linePos, int charCount, int lineCount )
        {
            //first try to build text based on user input mask string
            try
            {
                if (this.characterPositionFormat != null && this.characterPositionFormat.Length > 0)
                {
                    return this.BuildCaretText( this.characterPositionFormat, linePos, charPos, charCount, lineCount );
                }
            }
            catch
            {
            }
            //then fallback to internal text
            return this.BuildCaretText( DEFAULT_CHARACTER_POSITION_FORMAT, linePos, charPos, charCount, lineCount );

        }

		/// <summary>
		/// Each token is replaced wherever it appears, so a format may use it more than once;
		/// numbers are formatted with `FormatInfo` and text outside the tokens is copied unchanged.
		/// </summary>
		private string BuildCaretText(string format, int lineNumber, int charNumber, int totalChars, int totalLines)
		{
            StringBuilder  builder = new StringBuilder( format );
            builder .Replace( DEFAULT_LINE_TEXT, lineNumber.ToString( this.FormatInfo ) );
            builder.Replace(DEFAULT_CHAR_TEXT, charNumber.ToString( this.FormatInfo ) );
            builder.Replace(DEFAULT_LINE_COUNT_TEXT, totalLines.ToString( this.FormatInfo ) );
            builder.Replace(DEFAULT_CHAR_COUNT_TEXT, totalChars.ToString( this.FormatInfo ) );
       		return  builder.ToString();
        }

        /// <summary>
        /// Same fallback as the caret version: the custom `CursorPositionFormat` field if it is set
        /// and builds without error, otherwise "[X],[Y]".
        /// </summary>
        private string GetText( int mouseX, int mouseY )
        {
            //first try to build text based on user input mask string
            try
            {
                if (this.cursorPositionFormat != null && this.cursorPositionFormat.Length > 0)
                {
                    return this.BuildCursorText( this.cursorPositionFormat , mouseX, mouseY );
                }
            }
            catch
            {
            }
            //then fallback to internal text
            return this.BuildCursorText( DEFAULT_CURSOR_POSITION_FORMAT, mouseX, mouseY );

        }

        private string BuildCursorText( string format, int mouseX, int mouseY )
        {
            StringBuilder  builder = new StringBuilder( format );
            builder .Replace( DEFAULT_X_TEXT, mouseX.ToString( this.FormatInfo ) );
            builder.Replace(DEFAULT_Y_TEXT, mouseY.ToString( this.FormatInfo ) );
            // Without a control, the "[Width]" and "[Height]" tokens are left literally in the
            // text.
            if (null != this.Control)
            {
                builder.Replace( PLACEHOLDER_X_TEXT, 
                    this.Control.Width.ToString( this.FormatInfo ) );
                builder.Replace( PLACEHOLDER_Y_TEXT, 
                    this.Control.Height.ToString( this.FormatInfo ) );
            }
            return builder.ToString();
        }
		#endregion // String Building

		#region OnMeasureString

		// Measures the widest text the panel may show for its style so that
		// auto sized panels don't change width as their text changes.
		private Size OnMeasureString( Graphics g, Font font, StringFormat format, string text )
		{
			// Used as the measuring delegate for styles whose text changes at run time. Without a
			// graphics object or font nothing can be measured and an empty size is returned. The
			// `text` argument isn't used: each style measures its own samples instead.
			if ( null == g || null == font )
				return Size.Empty;

			Size size = Size.Empty;

			// Any style not listed leaves the size empty, so only the `MinWidth` floor below
			// applies.
			switch ( this.Style )
			{
				case PanelStyle.CharacterPosition:
				{
					string sampleText = this.GetText( 9999, 999999, 9999999, 999999 );
					size = Size.Ceiling( g.MeasureString( sampleText, font, PointF.Empty, format ) );
					break;
				}
				case PanelStyle.CursorPosition:
				{
					// Four-digit sample coordinates are measured through the current cursor
					// format, including any "[Width]" or "[Height]" replacements.
					string sampleText = this.GetText( 9999, 9999 );
					size = Size.Ceiling( g.MeasureString( sampleText, font, PointF.Empty, format ) );
					break;
				}
				case PanelStyle.KeyState:
				{
					// Both the on and off texts are measured and the larger width and height are
					// kept, so toggling the key doesn't resize the panel.
					SizeF onSize = g.MeasureString( this.KeyStateInfo.OnTextResolved, font, PointF.Empty, format );
					SizeF offSize = g.MeasureString( this.KeyStateInfo.OffTextResolved, font, PointF.Empty, format );
					SizeF maxSize = new SizeF( Math.Max( onSize.Width, offSize.Width ), Math.Max( onSize.Height, offSize.Height ) );
					size = Size.Ceiling( maxSize );
					break;
				}
				case PanelStyle.AutoStatusText:
				{
					UltraStatusBar statusBar = this.UltraStatusBar;
					if ( null == statusBar )
						return Size.Empty;

					// Measures every auto status text the bar returns and keeps the largest width
					// and height seen. Items that aren't strings are skipped; a missing bar or
					// list gives an empty size.
					ICollection statusTexts = statusBar.GetAutoStatusTexts();
					if ( null == statusTexts )
						return Size.Empty;

					SizeF maxSize = SizeF.Empty;
					foreach ( object item in statusTexts )
					{
						string statusText = item as string;
						if ( null == statusText )
							continue;

						SizeF textSize = g.MeasureString( statusText, font, PointF.Empty, format );
						if ( textSize.Width > maxSize.Width )
							maxSize.Width = textSize.Width;
						if ( textSize.Height > maxSize.Height )
							maxSize.Height = textSize.Height;
					}

					size = Size.Ceiling( maxSize );
					break;
				}
				case PanelStyle.Date:
				case PanelStyle.Time:
				{
					// Try every month and weekday to find the widest formatted text.
					SizeF maxSize = SizeF.Empty;
					// Days 22 to 28 are seven consecutive days, so every weekday name appears, and
					// they exist in every month, so every month name appears too. The time
					// 23:59:59 fills every hour, minute and second digit. The widest of the 84
					// formatted results sets the size.
					int year = DateTime.Today.Year;
					for ( int month = 1; month <= 12; month++ )
					{
						for ( int day = 1; day <= 7; day++ )
						{
							DateTime sampleDate = new DateTime( year, month, 21 + day, 23, 59, 59 );
							string dateText = this.FormatDateTime( sampleDate );
							SizeF textSize = g.MeasureString( dateText, font, PointF.Empty, format );
							if ( textSize.Width > maxSize.Width )
								maxSize.Width = textSize.Width;
							if ( textSize.Height > maxSize.Height )
								maxSize.Height = textSize.Height;
						}
					}

					size = Size.Ceiling( maxSize );
					break;
				}
			}

			// `MinWidth` acts as a floor on the measured width only; the measured height is kept
			// unchanged.
			if ( size.Width < this.minWidth )
				return new Size( this.minWidth, size.Height );

			return size;
		}

		#endregion //OnMeasureString

		#region FindForm

		/// <summary>
		/// Returns the form that holds the owning bar, or null when the panel has no bar.
		/// </summary>
		private Form FindForm()
		{
			if ( null == this.UltraStatusBar )
				return null;

			return this.UltraStatusBar.FindForm();
		}

		#endregion //FindForm

		#region ImageAndTextSize

        /// <summary>
        /// Combined image and text size with no borders or padding, computed from the caches after
        /// they are filled and laid out by the resolved image alignment. An owning bar is required,
        /// because `InitializeCaches` reads the bar's image list.
        /// </summary>
        internal Size ImageAndTextSize
        {
            get
            {
				this.InitializeCaches( );

				AppearanceData appData = new AppearanceData( );
				AppearancePropFlags flags = AppearancePropFlags.ImageHAlign | AppearancePropFlags.ImageVAlign;

				this.ResolveAppearance( ref appData, ref flags );

				ContentAlignment imageAlign = AppearanceData.ContentAlignmentFromHVAlign( appData.ImageHAlign, appData.ImageVAlign );

				return ImageAndTextUIElement.CalculateImageAndTextSize( this.sizeCache_Image, this.sizeCache_DisplayText,
					Size.Empty, Size.Empty, Size.Empty, false, UIElementBorderStyle.None,
					Border3DSide.All, imageAlign );
            }
        }
		#endregion //ImageAndTextSize

		#endregion // Internal Methods and Properties

		#region Public Methods and Properties
        #region ResolveAppearance
        /// <summary>
        /// Without a bar, only the panel's own appearance, if any, is merged into the requested
        /// properties. With a bar, resolution is delegated to the bar's `ResolvePanelAppearance`.
        /// </summary>
        public void ResolveAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
        {
            if ( null == this.owningControl )
            {
                if (this.HasAppearance )
                    AppearanceData.MergeAppearance( ref appearance, this.Appearance.Data, ref requestedProps );
            }
            else
                this.owningControl.ResolvePanelAppearance( this, ref appearance, ref requestedProps );
        }
        #endregion //ResolveAppearance

		#region ToString

		/// <summary>
        /// Returns a string representation of the object.
        /// </summary>
        /// <returns>Description of the panel</returns>
        public override string ToString()
        {
            // Builds a short description. For example, a `Text` panel keyed "status" gives "Panel
            // [Text], Key = status", and a checked state button adds ", (Checked)".
            StringBuilder builder = new StringBuilder();

			builder.AppendFormat( "Panel [{0}]", this.Style );
			
			if ( null != this.Key && this.Key.Length > 0 )
				builder.AppendFormat( ", Key = {0}", this.Key ) ;

			switch ( this.Style )
			{
				case PanelStyle.ControlContainer:
					if ( null != this.Control )
					{
						// A sited control is named by its site name, otherwise by its `Name`.
						if ( null != this.Control.Site )
							builder.AppendFormat( ", Control = {0}", this.Control.Site.Name );
						else
							builder.AppendFormat( ", Control = {0}", this.Control.Name );
					}
					break;

				case PanelStyle.KeyState:
					builder.AppendFormat( ", KeyState = {0}", this.KeyStateInfo.Key );
					break;

				case PanelStyle.Marquee:
					builder.AppendFormat( ", Marquee Style = {0}", this.MarqueeInfo.MarqueeStyle );
					break;

				case PanelStyle.Progress:
					builder.AppendFormat( ", Progress Style = {0}", this.ProgressBarInfo.Style );
					break;

				case PanelStyle.StateButton:
					if ( Checked )
						builder.Append( ", (Checked)" );
					break;
			}

			return builder.ToString();
		}

		#endregion //ToString

		#region ShowCaretPositionDialog

		/// <summary>
		/// Shows caret position dialog which allows user to control caret position in the associated control.
		/// </summary>
		/// <returns>Returns true if the dialog was shown otherwise false. Dialog isn't shown for all panel styles.</returns>
		/// <remarks><p class="body">You can show the caret position dialog box by calling the ShowCaretPositionDialog method. This dialog
		/// box additionally allows users to manually position the caret based on the size of the document.</p></remarks>
		public bool ShowCaretPositionDialog()
		{
			// Only a `CharacterPosition` panel that hosts a `RichTextBox` and is owned by a bar
			// can show the dialog; otherwise it returns false without firing any event.
			RichTextBox ctl = this.Control as RichTextBox;
			if (PanelStyle.CharacterPosition != this.Style || null == ctl)
				return false;

			UltraStatusBar owner = this.UltraStatusBar;
			if (null == owner)
				return false;

			CancelablePanelEventArgs cancelableArgs = new CancelablePanelEventArgs(this);
			// Handlers of the before event can cancel. In that case no dialog appears, the after
			// event isn't fired, and false is returned.
			owner.FireEvent(StatusBarEventIds.BeforeDisplayCharacterPositionDialog, cancelableArgs);
			if (cancelableArgs.Cancel)
				return false;

			CaretPositionDialog dlg = new CaretPositionDialog();
			dlg.InitializeDialog(ctl);

			Form owningForm = null;
			try
			{
				// Asserting `UIPermission` for safe top-level windows covers the `FindForm` call.
				// If finding the form fails, the dialog is shown without an owner.
				UIPermission formFindPermission = new UIPermission(UIPermissionWindow.SafeTopLevelWindows);
				formFindPermission.Assert();

				owningForm = this.FindForm();
			}
			catch
			{
			}

			// Errors from showing the dialog are ignored; the after event still fires and true is
			// returned.
			try
			{
				if (null == owningForm)
					dlg.ShowDialog();
				else
					dlg.ShowDialog(owningForm);
			}
			catch
			{ }

			dlg.Dispose();

			owner.FireEvent(StatusBarEventIds.AfterDisplayCharacterPositionDialog, new PanelEventArgs(this));
			return true;
		}
		#endregion //ShowCaretPositionDialog
		
		#region UltraStatusBar

		/// <summary>
		/// Returns a reference to the UltraStatusBar object associated with the panel.
		/// </summary>
		[ Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public UltraStatusBar UltraStatusBar
		{
			get{ return this.owningControl; }
		}

		#endregion // UltraStatusBar

		#region UIElement

		/// <summary>
		/// Returns the <see cref="PanelUIElement"/> associated with the panel.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public PanelUIElement UIElement
		{
			get 
			{ 
				// Searches the bar's element tree for the `PanelUIElement` whose context is this
				// panel. Returns null when there is no bar or no such element is found.
				if ( null == this.owningControl )
					return null;

				return this.owningControl.UIElement.GetDescendant( typeof( PanelUIElement ), this ) as PanelUIElement;
			}
		}

		#endregion // UIElement

		#region Appearance

		/// <summary>
		/// Appearance of the panel as well as other settings such as text and image alignments.
		/// <seealso cref="AppearanceBase"/>
		/// </summary>
        /// <remarks>
        /// <para class="body">
        /// By default, the <b>Appearance</b> property returns an <see cref="Infragistics.Win.AppearanceBase"/> object that has no property settings, which means that its properties will inherit their values from a related item in the object hierarchy. Each property has a related <b>Resolve()</b> method that determines how the final setting is obtained. For more detailed information, see <see cref="Infragistics.Win.AppearanceBase"/>.
        /// </para>
        /// <para class="note">
        /// <b>Note: </b>By setting the <b>Appearance</b> of a particular panel, you can change the appearance of a specific element in the <b>UltraStatusBar</b>.
        /// </para>
        /// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		[LocalizedDescription("LD_UltraStatusPanel_P_Appearance")]
		[LocalizedCategory("LC_Appearance")]
		public AppearanceBase Appearance
		{
			get
			{
                // The holder is created on first access, even by a plain read, and its change
                // event is hooked so that edits reach `OnSubObjectPropChanged`. On every access
                // the holder is re-linked to the bar's shared `Appearances` collection once a bar
                // exists.
                if ( this.appearanceHolder == null )
                {
                    this.appearanceHolder = new AppearanceHolder();
                    this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                }

                if ( this.owningControl != null )
                    this.appearanceHolder.Collection = this.owningControl.Appearances;

                return this.appearanceHolder.Appearance;
			}
			set
			{
                // Assigns only when the holder is new, holds no appearance yet, or receives a
                // different object, so assigning the same appearance twice raises no change
                // notice.
                if (( this.appearanceHolder == null ) || 
                    !this.appearanceHolder.HasAppearance ||
                    ( value != this.appearanceHolder.Appearance ))
                {
                    if ( this.appearanceHolder == null )
                    {
                        this.appearanceHolder = new AppearanceHolder();
                        this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                    }

                    if ( this.owningControl != null )
                        this.appearanceHolder.Collection = this.owningControl.Appearances;

                    this.appearanceHolder.Appearance = value;

					// A new appearance may bring a different font or image, so auto sized panels
					// drop their measurements.
					if ( this.sizingMode == PanelSizingMode.Automatic )
					{
						this.InvalidateTextSize();
						this.InvalidateImageSize();
					}

	                this.NotifyPropChange( StatusBarPropertyIds.Appearance );
				}
			}
		}


		/// <summary>
		/// Returns true if the panel has an Appearance instance.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public bool HasAppearance
		{
			// Reading `Appearance` creates a holder, but this check doesn't, so it tests for
			// settings without allocating anything.
			get { return ( this.appearanceHolder != null ) && ( this.appearanceHolder.HasAppearance ); }
		}

		/// <summary>
		/// Used by the designer to determine whether to serialize the appearance property.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeAppearance() 
		{ 
            // Serialized only when an appearance exists and the holder reports something to save.
            return this.HasAppearance ? this.appearanceHolder.ShouldSerialize() : false; 
		}

		/// <summary>
		/// Resets the Appearance to a default state.
		/// </summary>
        /// <remarks>
        /// <para class="body">
        /// Since no <see cref="Infragistics.Win.AppearanceBase"/> instance created, calling <b>Reset</b> resets appearance to its default values.
        /// </para>
        /// </remarks>
		[EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetAppearance( )
		{
            // With no appearance there is nothing to reset, and no change is reported.
            if ( this.HasAppearance )
            {
                this.appearanceHolder.Reset();
	            this.NotifyPropChange( StatusBarPropertyIds.Appearance );
            }
		}

		#endregion Appearance
		
		#region Width/WidthResolved
		/// <summary>
		/// The width of the panel. Used if <see cref="SizingMode"/> is set to <b>Fixed</b>.
		/// </summary>
		[LocalizedDescription("LD_UltraStatusPanel_P_Width")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( DEFAULT_WIDTH )]
		public int Width
		{
			get { return this.width; }
			set
			{
				// Setting the current value does nothing, and a negative width throws before
				// anything changes.
				if ( this.width == value )
					return;

				if ( value < 0 )
					throw new ArgumentOutOfRangeException( SR.GetString("LE_V2_Exception_13") );

				this.width = value;

				this.NotifyPropChange( StatusBarPropertyIds.Width );
			}
		}

		/// <summary>
		/// Returns the width of the panel.
		/// </summary>
		/// <remarks><p class="body">The <b>WidthResolved</b> property is read-only at runtime and returns the calculated width. The value of this property is based on values of the <see cref="SizingMode"/> and <see cref="Width"/> properties.</p></remarks>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public int WidthResolved
		{
			get
			{
				// Without a bar or element, the stored `Width` is returned. Otherwise layout is
				// verified first, so the element's rectangle reflects the current sizing, such as
				// the stretched width of a `Spring` panel.
				if ( null == this.owningControl )
					return this.width;

				UIElement uiElement = this.UIElement;
				if ( null == uiElement )
					return this.width;

				uiElement.VerifyChildElements();

				return uiElement.Rect.Width;
			}
		}
		#endregion //Width/WidthResolved
	
		#region AutoSizeWidth

		/// <summary>
		/// Automatically calculates the appropriate width for the panel based on the panel's settings, then returns the calculated width.
		/// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int AutoSizeWidth
		{
			get
			{
				// Panels without a bar, and styles that can't auto size (`ControlContainer`,
				// `MDIList`, `Progress`), report the stored `Width`.
				if ( null == this.UltraStatusBar || false == this.CanAutoSize )
					return this.Width;

				this.InitializeCaches( );

				AppearanceData appData = new AppearanceData( );
				AppearancePropFlags flags = AppearancePropFlags.ImageHAlign | AppearancePropFlags.ImageVAlign;

				this.ResolveAppearance( ref appData, ref flags );

				ContentAlignment imageAlign = AppearanceData.ContentAlignmentFromHVAlign( 
					appData.ImageHAlign, appData.ImageVAlign );

				int retValue = 0;

				// Button styles are measured as buttons using the bar's resolved button style;
				// `MDIList` and `StateButton` are measured as state buttons.
				if ( this.IsButtonStyle )
				{
                    UIElementButtonType buttonType = this.IsStateButtonStyle ? UIElementButtonType.StateButton : UIElementButtonType.Button;

					retValue = ImageAndTextUIElement.CalculateButtonImageAndTextSize( this.sizeCache_Image, this.sizeCache_DisplayText,
						Size.Empty, Size.Empty, Size.Empty, false, this.UltraStatusBar.ButtonStyleResolved,
						buttonType, Border3DSide.All,
						imageAlign ).Width;

					// With padding set, a button panel draws a border (see `BorderStyleResolved`),
					// so its left and right border widths are added.
					if (!this.Padding.IsEmpty )
					{
						UIElementBorderWidths borderWidths  = DrawUtility.CalculateBorderWidths( 
							this.BorderStyleResolved, Border3DSide.All );

						retValue += borderWidths.Left + borderWidths.Right;
					}
				}
				else
				{
					// Non-button panels have their resolved border included in the measured size.
					retValue = ImageAndTextUIElement.CalculateImageAndTextSize( this.sizeCache_Image, this.sizeCache_DisplayText,
						Size.Empty, Size.Empty, Size.Empty, false,
						BorderStyleResolved,
						Border3DSide.All,
						imageAlign ).Width;
				}

				// Add the padding.
				if ( this.Padding.Width > 0 )
					retValue += this.Padding.Width * 2;

				// `Padding.Width` is added on both sides. For example, a button measuring 60 with
				// 2-pixel borders and padding 4 gives 60+2+2+8=72.
				return retValue;
			}
		}

		/// <summary>
		/// Fills whichever size cache is empty, first resolving all render properties so that font
		/// and image come from the full appearance chain. It reads the bar's image list and image
		/// scaling, so an owning bar is required.
		/// </summary>
		private void InitializeCaches()
		{
			AppearanceData appData = new AppearanceData();
			AppearancePropFlags flags = AppearancePropFlags.AllRender;
			this.ResolveAppearance( ref appData, ref flags );

			// Determine the Image size.
			if ( this.sizeCache_Image == Size.Empty )
				this.sizeCache_Image = ImageAndTextUIElement.CalculateImageSize(
					appData.GetImage( this.owningControl.ImageList ),
					this.owningControl.ScaleImages,
					this.owningControl.ScaledImageSize,
					false );

			// Determine the text size.
			if ( this.sizeCache_DisplayText == Size.Empty ) 
			{
				// Styles whose text changes over time get `OnMeasureString`, so their widest
				// possible text is measured; other styles measure their current `DisplayText`.
				ImageAndTextUIElement.MeasureStringDelegate msd	= null;

				switch ( this.Style )
				{
					case PanelStyle.AutoStatusText:
					case PanelStyle.CharacterPosition:
					case PanelStyle.CursorPosition:
					case PanelStyle.Date:
					case PanelStyle.KeyState:
					case PanelStyle.Time:
						msd = new ImageAndTextUIElement.MeasureStringDelegate( this.OnMeasureString );
						break;
				}

				this.sizeCache_DisplayText = ImageAndTextUIElement.CalculateTextSize( 
					this.DisplayText, 
					System.Drawing.Text.HotkeyPrefix.None, 
					false, 
					this.owningControl, 
					ref appData, 
					msd ); 
			}
		}
		#endregion // AutoSizeWidth

		#region MinWidth
		/// <summary>
		/// The minimum width of the panel.
		/// </summary>
		/// <remarks><p class="body">The panel's width will be constrained to the value of the <b>MinWidth</b> property. This restriction applies at runtime to panels whose <see cref="SizingMode"/> is <see cref="PanelSizingMode.Fixed"/> or <see cref="PanelSizingMode.Spring"/>, and to panels whose <b>SizingMode</b> property is <see cref="PanelSizingMode.Automatic"/> and whose calculated width is less than the value of the MinWidth property.</p>
		/// <p class="body">Note that if the framework enforces a minimum width in addition to the value of the MinWidth property, the status bar's MinWidth property value will be ignored in favor of the higher value.</p></remarks>
		[LocalizedDescription("LD_UltraStatusPanel_P_MinWidth")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( DEFAULT_MIN_WIDTH )]
		public int MinWidth
		{
			get{ return this.minWidth; }
			set
			{
				if ( this.minWidth == value )
					return;

				// Used by `OnMeasureString` as a floor on the measured text width.
				this.minWidth = value;

				this.NotifyPropChange( StatusBarPropertyIds.MinWidth );
			}
		}
		#endregion //MinWidth

		#region ToolTipText
		/// <summary>
		/// The tooltip text for the panel.
		/// </summary>
		/// <remarks><p class="body"><b>ToolTipText</b> can be used to set the tooltip for a particular panel in the status bar. <b>ToolTipText</b> is used to set or return the tooltip to be displayed when the mouse is hovered over the panel.</p></remarks>
		[LocalizedDescription("LD_UltraStatusPanel_P_ToolTipText")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( "" )]
		[Localizable(true)]
		public string ToolTipText
		{
			get{ return this.toolTipText; }
			set
			{
				// Null and empty count as different values here, so switching between them raises
				// a change notice.
				if ( value == this.toolTipText )
					return;

				this.toolTipText = value;

				this.NotifyPropChange( StatusBarPropertyIds.ToolTipText );
			}
		}
		#endregion //ToolTipText

		#region Style
        /// <summary>
		/// The panel's style. The panels style determines its behavior. 
		/// </summary>
		[LocalizedDescription("LD_UltraStatusPanel_P_Style")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( PanelStyle.Text )]
		public PanelStyle Style
		{
			get
			{
				return this.style;
			}
			set
			{
				if ( this.style == value )
					return;

				// Undefined enum values are rejected before any event wiring changes.
				if ( !Enum.IsDefined( typeof( PanelStyle ), value ) )
					throw new InvalidEnumArgumentException( "value", (int)value, typeof( PanelStyle ) );

                // Order matters. Event hooks and the hosted control are released under the old
                // style, because both methods switch on it, and are then rebuilt under the new
                // style. Stale position text is cleared and both size caches are dropped.
                this.InEditModeDispose();
                this.DetachControl();

				this.style = value;

                this.InEditModeInitialize();
                this.AttachControl();
                this.SetStatusText(null);

				this.InvalidateTextSize();
				this.InvalidateImageSize();

				this.NotifyPropChange( StatusBarPropertyIds.Style );
			}
		}
		#endregion // Style

		#region BorderStyle/BorderStyleResolved
		/// <summary>
		/// The panel's border style.
		/// </summary>
		[LocalizedDescription("LD_UltraStatusPanel_P_BorderStyle")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( UIElementBorderStyle.Default )]
		public UIElementBorderStyle BorderStyle
		{
			get { return this.borderStyle; }
			set
			{
				if ( this.borderStyle == value )
					return;

				if ( !Enum.IsDefined( typeof( UIElementBorderStyle ), value ) )
					throw new InvalidEnumArgumentException( "value", (int)value, typeof( UIElementBorderStyle ) );

				this.borderStyle = value;

				this.NotifyPropChange( StatusBarPropertyIds.BorderStyle );
			}
		}

		/// <summary>
		/// Return the resolved <see cref="BorderStyle"/> property value.
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public UIElementBorderStyle BorderStyleResolved
		{
			get
			{
				// Button panels without padding draw no border of their own.
				//
				if (this.Style == PanelStyle.Button || this.Style == PanelStyle.StateButton)
				{
					if (this.Padding == Size.Empty)
					{
						return UIElementBorderStyle.None;
					}
				}

				// Resolution order: the panel's own style; then the bar's `BorderStylePanel` if
				// the panel says `Default`; then `Solid` if the value is still `Default`; finally
				// `DrawUtility` adjusts the result for the panel's element.
				UIElementBorderStyle borderStyle = this.borderStyle;

				// If BorderStyle of the ultra status panel is not specified, then use the
				// BorderStylePanel of the owning status bar.
				//
				if (UIElementBorderStyle.Default == borderStyle && null != this.owningControl)
					borderStyle = this.owningControl.BorderStylePanel;

				if (UIElementBorderStyle.Default == borderStyle)
					borderStyle = UIElementBorderStyle.Solid;

				// The element may be null when the panel has no bar or isn't laid out.
				return DrawUtility.AdjustBorderStyle( borderStyle, this.UIElement );
			}
		}
		#endregion // BorderStyle

		#region Index
		/// <summary>
		/// The panel's index within the panel collection.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[RefreshProperties( RefreshProperties.All ) ]
		[LocalizedDescription("LD_UltraStatusPanel_P_Index")]
		[LocalizedCategory("LC_Appearance")]
		public int Index
		{
			get
			{
				if ( null == this.owningCollection )
					return -1;

				// -1 means the panel belongs to no collection.
				return this.owningCollection.IndexOf( this );
			}
			set
			{
				// A negative index throws, as does setting an index on a panel that belongs to no
				// collection; setting the current index does nothing.
				if ( value < 0 )
					throw new ArgumentOutOfRangeException( SR.GetString("LE_V2_Exception_14") );

				if ( null == owningCollection )
					throw new NotSupportedException( SR.GetString("LE_V2_Exception_15") );

				if ( this.owningCollection.IndexOf(this) == value )
					return;

				// Let the collection take care of moving the panel.
				((IList)this.owningCollection)[value] = this;

				// Reported only after the collection has moved the panel.
				this.NotifyPropChange( StatusBarPropertyIds.Index );
			}
		}
		#endregion //Index

        #region Control
        /// <summary>
        /// A control that is hosted in the panel. The control will be displayed in the panel.
        /// </summary>
		[TypeConverter( typeof( Infragistics.Win.UltraWinStatusBar.Design.PanelControlConverter ) )]
		[MergableProperty( false )]
		[LocalizedDescription("LD_UltraStatusPanel_P_Control")]
		[LocalizedCategory("LC_Behavior")]
		[DefaultValue( null )]
        public Control Control
        {
            get
            {
                return this.control;
            }
            set
            {
                if ( this.control == value )
                    return;

                this.InEditModeDispose();
                this.DetachControl();

                this.control = value;

                // The old control's hooks were removed before the field changed, and the new
                // control's hooks are added after, so no handler stays attached to the previous
                // control.
                this.AttachControl();
                this.InEditModeInitialize();

                this.NotifyPropChange( StatusBarPropertyIds.Control );
            }
        }
        #endregion //Control

		#region Text/DisplayText
		/// <summary>
		/// The text of the panel.
		/// </summary>
        /// <remarks>
        /// <p class="body">If the <see cref="UltraStatusPanel.Style"/> property is set to <b>DateTime</b> or <b>Time</b> the <b>Text</b> property is not needed as the <see cref="UltraStatusPanel.DisplayText"/> will return the current time in the appropriate format.</p>
        /// <p class="body">For a more in depth discussion of <b>UltraStatusPanel</b> styles see the <a href="AdvancedFeatures.3.029.html">Status Bar Panel Styles</a> topic under the <b>General Usage -&gt; Advanced Features -&gt; UltraStatusBar</b> node.</p>
        /// </remarks> 
		[LocalizedDescription("LD_UltraStatusPanel_P_Text")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( DEFAULT_TEXT )]
		[Localizable(true)]
		public string Text
		{
			get{ return this.text; }
			set
			{
				// Null is stored as an empty string, so assigning null to an already empty `Text`
				// does nothing.
				if ( this.text == value || ( null == value && this.text == string.Empty ) )
					return;

				if ( null == value )
					this.text = string.Empty;
				else
					this.text = value;

				// `Text` feeds `DisplayText` for most styles, so its measured size is cleared.
				this.InvalidateTextSize();

				this.NotifyPropChange( StatusBarPropertyIds.Text );
			}
		}

		/// <summary>
		/// Used for the different text strings that need to be displayed at runtime.
		/// </summary>
        /// <remarks>
        /// <p class="body">If the <see cref="UltraStatusPanel.Style"/> property is set to <b>DateTime</b> or <b>Time</b> the <b>Text</b> property is not used, instead <b>DisplayText</b> will return the current time in the appropriate date and time format.</p>
        /// <p class="body">For a more in depth discussion of <b>UltraStatusPanel</b> styles see the <a href="AdvancedFeatures.3.029.html">Status Bar Panel Styles</a> topic under the <b>General Usage -&gt; Advanced Features -&gt; UltraStatusBar</b> node.</p>
        /// </remarks> 
		[Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public string DisplayText
		{
			get
			{
				// Chooses the shown text by style. `Date` and `Time` format the current clock on
				// every read, so each repaint shows the time at that moment.
				switch ( this.style )
				{
					case PanelStyle.Date:
					case PanelStyle.Time:
						return this.FormatDateTime( DateTime.Now );
                    case PanelStyle.ControlContainer:
                        return string.Empty;
                    case PanelStyle.Progress:
                        return UltraProgressBar.FormatText(this.ProgressBarInfo, null);
                    case PanelStyle.KeyState:
                        // Shows the on text while the key is toggled. When the key is off, the off
                        // text is shown only under the `ChangeText` display style; otherwise the
                        // on text is still shown.
                        return this.KeyStateInfo.Toggled ? 
                            this.KeyStateInfo.OnTextResolved :
                            this.KeyStateInfo.DisplayStyle == KeyStateDisplayStyle.ChangeText ? 
                            this.KeyStateInfo.OffTextResolved : this.KeyStateInfo.OnTextResolved;

					case PanelStyle.AutoStatusText:
					case PanelStyle.CursorPosition:
					case PanelStyle.CharacterPosition:
						// If the text is specified or dynamic, return that.
						if (null != this.dynamicPositionText && this.dynamicPositionText.Length > 0)
							return this.dynamicPositionText;

						// Otherwise return the regular text.
						return this.text;

					case PanelStyle.Marquee:
						// Marquee text comes from `MarqueeInfo`, which is created on first read.
						return this.MarqueeInfo.CurrentText;

					default:
                        return this.text;
				}
			}
		}
		
		#endregion // Text/DisplayText

		#region Enabled
        /// <summary>
        /// The panels enabled state.
        /// </summary>
        [LocalizedDescription("LD_UltraStatusPanel_P_Enabled")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( true )]
        public bool Enabled
        {
            get
            {
                return this.enabled;
            }
            set
            {
                if ( this.enabled == value )
                    return;

                this.enabled = value;

				this.NotifyPropChange( StatusBarPropertyIds.Enabled );
            }
        }
		#endregion //Enabled

        #region Visible

        /// <summary>
        /// Panels visible state.
        /// </summary>
		[LocalizedDescription("LD_UltraStatusPanel_P_Visible")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( true )]
        public bool Visible
        {
            get{ return this.visible; }
            set
            {
                if ( this.visible == value )
                    return;

                this.visible = value;

				this.NotifyPropChange( StatusBarPropertyIds.Visible );
            }

		}
        #endregion // Visible

        #region SizingMode
		/// <summary>
        /// Panels sizing mode.
        /// </summary>
        [LocalizedDescription("LD_UltraStatusPanel_P_SizingMode")]
		[LocalizedCategory("LC_Behavior")]
		[DefaultValue( DEFAULT_SIZING_MODE )]
        public PanelSizingMode SizingMode
        {
            get{ return this.sizingMode; }
            set
            {
                if ( this.sizingMode == value )
                    return;

				if ( !Enum.IsDefined( typeof( PanelSizingMode ), value ) )
					throw new InvalidEnumArgumentException( "value", (int)value, typeof( PanelSizingMode ) );

                this.sizingMode = value;

				this.NotifyPropChange( StatusBarPropertyIds.SizingMode );
            }
        }

		#endregion // SizingMode

		#region CharacterPositionFormat
		/// <summary>
		/// Indicates the format used to display the character and line of the cursor for a panel with <see cref="UltraStatusPanel.Style"/> set to <b>PanelStyle.CharacterPosition</b>.
		/// </summary>
		/// <remarks>
        /// <p class="body"><b>CharacterPositionFormat</b> allows you to customize the position displayed in a <b>CharacterPosition</b> by using special characters as placeholders, which the status bar will replace with its calculated information.</p>
        /// <p class="body">The following placeholders are available:
        /// <ul class="body">
        /// <li><b>[Line]</b>:		Displays the current line in the Rich Text Box control</li>
        /// <li><b>[Char]</b>:		Displays how the current character in the current line</li>
        /// <li><b>[LineCount]</b>:	Displays the total number of lines in the Rich Text Box</li>
        /// <li><b>[CharCount]</b>:	Displays the total number of characters in the Rich Text Box</li>
        /// </ul>
        /// </p> 
        /// <p class="body">By default <see cref="UltraStatusPanel.CharacterPositionFormat"/> is <b>"Ln [Line]\tCh [Char]"</b>, where <b>"\t"</b> represents a tab key character. For example, in the example above, if the <b>CharacterPositionFormat</b> was set to <b>"Line: [Line]  Char: [Char]"</b> it would appear as: <i>"Line: 15  Char: 6"</i> to indicate line 15, character 6 is the current caret position within the branched <see cref="RichTextBox"/>.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraStatusPanel_P_CharacterPositionFormat")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( DEFAULT_CHARACTER_POSITION_FORMAT )]
        [Localizable( true )]
		public string CharacterPositionFormat
		{
			get
			{
				// The getter maps null to empty, but `GetText` reads the field, and null and empty
				// both fall back to the default format.
				if ( null == this.characterPositionFormat )
					return string.Empty;

				return this.characterPositionFormat;
			}
			set
			{
                if ( this.characterPositionFormat == value )
                    return;

				this.characterPositionFormat = value;

                // Only a `CharacterPosition` panel remeasures and rebuilds its text immediately
                // from the hosted `RichTextBox`; with no such box, the rebuild returns at once.
                if (PanelStyle.CharacterPosition == this.Style)
                {
                    this.InvalidateTextSize();
                    this.OnSelectionChanged(this.Control as RichTextBox);
                }

				this.NotifyPropChange( StatusBarPropertyIds.CharacterPositionFormat );
			}
		}
		#endregion //CharacterPositionFormat
		
		#region CursorPositionFormat

		/// <summary>
        /// Indicates the format used to display the mouses position for a panel with <see cref="UltraStatusPanel.Style"/> set to <b>PanelStyle.CursorPosition</b>.
        /// </summary>
        /// <remarks>
        /// <p class="body"><b>CursorPositionFormat</b> allows you to customize the position displayed in a <b>CursorPosition</b> by using special characters as placeholders, which the status bar will replace with its calculated information.</p>
        /// <p class="body">The following placeholders are available:
        /// <ul class="body">
        /// <li><b>[X]</b>: 		Displays the <b>X</b> coordinate of the current mouse position  relative to the parent control</li>
        /// <li><b>[Y]</b>: 		Displays the <b>Y</b> coordinate of the current mouse position  relative to the parent control</li>
        /// <li><b>[Width]</b>:	Displays the <b>Width</b> of the parent control</li>
        /// <li><b>[Height]</b>:	Displays the <b>Height</b> of the parent control</li>
        /// </ul>
        /// </p> 
        /// <p class="body">By default <see cref="UltraStatusPanel.CursorPositionFormat"/> is <b>"[X],[Y]"</b>, which instructs the status bar to display the <b>X</b> and <b>Y</b> coordinates of the current mouse coordinates relative to the parent control using a comma to separate the coordinates. For example, in the example above, the current mouse position is <b>11</b> pixels from the left edge of the branched <see cref="RichTextBox"/>, and <b>231</b> pixels from its top edge. If the property was changed to <b>"X: [X]  Y: [Y]"</b>, the text would appear as <i>"X: 11  Y: 231"</i></p>
        /// </remarks>
		[LocalizedDescription("LD_UltraStatusPanel_P_CursorPositionFormat")]
		[LocalizedCategory("LC_Appearance")]
        [DefaultValue( DEFAULT_CURSOR_POSITION_FORMAT )]
        [Localizable(true)]
        public string CursorPositionFormat
        {
            get
            {
                if (null == this.cursorPositionFormat)
                    return string.Empty;
                
                return this.cursorPositionFormat;
            }
            set
            {
                if ( this.cursorPositionFormat == value )
                    return;

                this.cursorPositionFormat = value;

                // Cursor text is rebuilt on the next mouse move, so only the measured size is
                // cleared here.
                if (PanelStyle.CursorPosition == this.Style)
                {
                    this.InvalidateTextSize();
                }

				this.NotifyPropChange( StatusBarPropertyIds.CursorPositionFormat );
            }
        }
		#endregion //CursorPositionFormat

		#region DateTimeFormat
		/// <summary>
		/// Specifies the format in which the date and time are displayed.
		/// </summary>
		/// <remarks>
		/// <p class="body">This property allows you to specify the date and/or time a <b>ControlPanel</b> will display. For additional information about date and time formatting see the <b>ToString</b> method on the <see cref="DateTime"/> class in the .NET framework help.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraStatusPanel_P_DateTimeFormat")]
		[LocalizedCategory("LC_Appearance")]
        [DefaultValue( "" )]
        [Localizable(true)]
        public string DateTimeFormat
        {
            get
            {
				if ( null == this.dateTimeFormat )
					return string.Empty;
				
				return this.dateTimeFormat;
            }
            set
            {
                if ( this.dateTimeFormat == value )
                    return;

				this.dateTimeFormat = value;

				// `Date` and `Time` are the only styles that format with this value, so only they
				// remeasure.
				if (this.Style == PanelStyle.Date || this.Style == PanelStyle.Time)
					this.InvalidateTextSize();

				this.NotifyPropChange( StatusBarPropertyIds.DateTimeFormat );
            }
        }
		#endregion //DateTimeFormat

		#region ProgressBarInfo

		/// <summary>
		/// Indicates the progress bar associated with this panel.
        /// </summary>
        /// <remarks>
        /// <para class="body">
        /// By default, the <b>ProgressBarInfo</b> property return an <see cref="Infragistics.Win.UltraWinProgressBar.ProgressBarInfo"/> object that has no property settings, which means that its properties will inherit their values from a related item in the object hierarchy. Each property has a related <b>Resolve()</b> method that determines how the final setting is obtained. For more detailed information, see <see cref="Infragistics.Win.UltraWinProgressBar.ProgressBarInfo"/>.
        /// </para>
        /// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		[LocalizedDescription("LD_UltraStatusPanel_P_ProgressBarInfo")]
		[LocalizedCategory("LC_Appearance")]
		public ProgressBarInfo ProgressBarInfo
		{
			get
			{
				// Created on first access, with its change event hooked and the panel's current
				// `FormatInfo` copied in; later changes are pushed by the `FormatInfo` setter.
				if ( null == this.progressBarInfo )
				{
					this.progressBarInfo = new ProgressBarInfo();
					this.progressBarInfo.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					this.progressBarInfo.FormatInfo = this.FormatInfo;
				}

				return this.progressBarInfo;
			}
		}

		/// <summary>
		/// Used by the designer to determine whether to serialize the ProgressBarInfo property.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeProgressBarInfo() 
		{  
            // Serialized only if it was ever created and it reports settings to save.
            return this.progressBarInfo != null ? this.progressBarInfo.ShouldSerialize() : false; 
		}

		/// <summary>
		/// Resets the ProgressBarInfo to a default state.
		/// </summary>
        /// <remarks>
        /// <para class="body">
        /// Since no <see cref="Infragistics.Win.UltraWinProgressBar.ProgressBarInfo"/> instance created, calling <b>Reset</b> resets appearance to its default values.
        /// </para>
        /// </remarks>
		[EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetProgressBarInfo( )
		{
			// Without an instance there are no settings to reset.
			if (null != this.progressBarInfo)
				this.progressBarInfo.Reset();
		}
		#endregion //ProgressBarInfo

		#region KeyStateInfo

		/// <summary>
		/// Indicates the key associated with this panel.
		/// </summary>
        /// <remarks>
        /// <para class="body">
        /// By default, the <b>KeyStateInfo</b> property return an <see cref="Infragistics.Win.UltraWinStatusBar.KeyStateInfo"/> object that has no property settings, which means that its properties will inherit their values from a related item in the object hierarchy. Each property has a related <b>Resolve()</b> method that determines how the final setting is obtained.
        /// </para>
        /// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		[LocalizedDescription("LD_UltraStatusPanel_P_KeyStateInfo")]
		[LocalizedCategory("LC_Appearance")]
		public KeyStateInfo KeyStateInfo
		{
			get
			{
				if ( null == this.keyStateInfo )
				{
					// A new instance starts with the live toggle state of its key, so the first
					// display matches the keyboard.
					this.keyStateInfo = new KeyStateInfo();
					this.keyStateInfo.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					this.keyStateInfo.Toggled = KeyStateMonitor.GetToggleState(this.keyStateInfo.Key);
				}

				return this.keyStateInfo;
			}
		}

		/// <summary>
		/// Used by the designer to determine whether to serialize the KeyStateInfo property.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeKeyStateInfo() 
		{  
            return this.keyStateInfo != null ? this.keyStateInfo.ShouldSerialize() : false; 
		}

		/// <summary>
		/// Resets the KeyStateInfo to a default state.
		/// </summary>
        /// <remarks>
        /// <para class="body">
        /// Since no <see cref="Infragistics.Win.UltraWinStatusBar.KeyStateInfo"/> instance created, calling <b>Reset</b> resets appearance to its default values.
        /// </para>
        /// </remarks>
		[EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetKeyStateInfo( )
		{
			if (null != this.keyStateInfo)
				this.keyStateInfo.Reset();
		}
		#endregion //KeyStateInfo
	
		#region Padding

		/// <summary>
		/// Specifies the padding size.
		/// </summary>
		[LocalizedDescription("LD_UltraStatusPanel_P_Padding")]
		[LocalizedCategory("LC_Appearance")]
		public Size Padding
		{
			get{ return this.padding; }
			set
			{
				if ( this.padding == value )
					return;

				// Both dimensions must be non-negative. Zero padding also makes button panels draw
				// no border in `BorderStyleResolved`.
				if ( value.Width < 0 || value.Height < 0 )
					throw new ArgumentException( SR.GetString("LE_V2_Exception_16") );

				this.padding = value;

				this.NotifyPropChange( StatusBarPropertyIds.Padding );
			}
		}

		/// <summary>
		/// Used by the designer to determine whether to serialize the Padding property.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializePadding() 
		{ 
			// Zero padding is the default and isn't written.
			return this.padding != Size.Empty; 
		}

		/// <summary>
		/// Resets the Padding to a default state.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetPadding( )
		{
			// Going through the setter raises the change notice only when padding was actually
			// set.
			this.Padding = Size.Empty;
		}
		#endregion // Padding

		#region Checked
		/// <summary>
		/// Returns a boolean value indicating if the panel is checked.
		/// </summary>
        /// <remarks>
        /// <p class="body">The <b>Checked</b> property was added to the <see cref="UltraStatusPanel"/> class to support panels with <see cref="UltraStatusPanel.Style"/> set to <b>StateButton</b>.</p>
        /// </remarks>
        [LocalizedDescription("LD_UltraStatusPanel_P_Checked")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( false )]
		public bool Checked
		{
			get
			{
				return this.isChecked;
			}
			set
			{
				if ( this.isChecked == value )
					return;

				this.isChecked = value;

				// A change fires the bar's `ButtonClick` event before the change notice; nothing
				// fires when the value is unchanged or there is no bar.
				if ( null != this.UltraStatusBar )
					this.UltraStatusBar.FireEvent( StatusBarEventIds.ButtonClick, new PanelEventArgs(this) );

				this.NotifyPropChange( StatusBarPropertyIds.Checked );
			}
		}
		#endregion //Checked

		#region Private\Internal Properties

		#region IsButtonStyle

		private bool IsButtonStyle
		{
			get
			{
                // `MDIList` counts as a button style alongside `Button` and `StateButton`, which
                // affects how `AutoSizeWidth` measures it.
                switch (this.Style)
                {
					case PanelStyle.Button:
					case PanelStyle.MDIList:
					case PanelStyle.StateButton:
						return true;

                    default:
                        return false;
                }
			}
		}
		#endregion //IsButtonStyle

		#region IsStateButtonStyle

		private bool IsStateButtonStyle
		{
			get
			{
				return this.Style == PanelStyle.MDIList || this.Style == PanelStyle.StateButton;
			}
		}
        #endregion //IsStateButtonStyle

        #region SelectionChangedHandler
        private EventHandler SelectionChangedHandler
        {
			get
			{
				// Created once and reused, so the handler removed in `InEditModeDispose` is the
				// same instance added in `InEditModeInitialize`.
				if (null == this.selectionChangedHandler)
                    this.selectionChangedHandler = new EventHandler( this.OnSelectionChanged );
				return this.selectionChangedHandler;
			}
		}
		#endregion //SelectionChangedHandler

		#region ResizeHandler
		private EventHandler ResizeHandler
		{
			get
			{
				if (null == this.resizeHandler)
					this.resizeHandler = new EventHandler(this.OnControlResize);
				return this.resizeHandler;
			}
		}
		#endregion //ResizeHandler

		#region MouseMoveHandler
		private MouseEventHandler MouseMoveHandler
		{
			get
			{
				if (null == this.mouseMoveHandler)
					this.mouseMoveHandler = new MouseEventHandler( this.OnMouseMove );
				return this.mouseMoveHandler;
			}
		}
		#endregion //MouseMoveHandler

		#region MouseLeaveHandler
		private EventHandler MouseLeaveHandler
		{
			get
			{
                if (null == this.mouseLeaveHandler)
                    this.mouseLeaveHandler = new EventHandler( this.OnMouseLeave );
				return this.mouseLeaveHandler;
			}
		}
		#endregion //MouseLeaveHandler
		
        #region CanAutoSize

		private bool CanAutoSize
		{
			get
			{
				// These styles aren't measured, and `AutoSizeWidth` returns the stored `Width` for
				// them.
				switch ( Style )
				{
                    case PanelStyle.ControlContainer:
                    case PanelStyle.MDIList:
                    case PanelStyle.Progress:
						return false;
					default:
						return true;
				}
					
			}
		}
		#endregion //CanAutoSize

		#region MarqueeInfo
		/// <summary>
		/// Indicates the MarqueeInfo associated with this panel.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		[LocalizedDescription("LD_UltraStatusPanel_P_MarqueeInfo")]
		[LocalizedCategory("LC_Appearance")]
		public MarqueeInfo MarqueeInfo
		{
			get
			{
				if ( null == this.marqueeInfo )
				{
					// The marquee receives the panel itself; `InitControl` restarts it once the
					// panel has a bar.
					this.marqueeInfo = new MarqueeInfo(this);
					this.marqueeInfo.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.marqueeInfo;
			}
		}

		/// <summary>
		/// Used by the designer to determine whether to serialize the MarqueeInfo property.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeMarqueeInfo() 
		{  
			// Serialized only if it was ever created and it reports settings to save.
			return this.marqueeInfo != null ? this.marqueeInfo.ShouldSerialize() : false; 
		}

		/// <summary>
		/// Resets the MarqueeInfo to a default state.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetMarqueeInfo( )
		{
			if (null != this.marqueeInfo)
				this.marqueeInfo.Reset();
		}
		#endregion //MarqueeInfo

        #region WrapText
        /// <summary>
        /// Indicates whether appearance's text space is to be wrapped.
        /// </summary>
        /// <remarks>
        /// The resolved property <b>WrapTextResolved</b> returns this property value if this property is not <b>Default</b>. Otherwise it returns the UltraStatusBar's <see cref="UltraStatusBar.WrapTextPanel"/> property value.
        /// </remarks>
        [LocalizedDescription("LD_UltraStatusBar_P_WrapText")]
        [LocalizedCategory("LC_Appearance")]
        [DefaultValue(DefaultableBoolean.Default)]
        public DefaultableBoolean WrapText
        {
            get { return this.wrapText; }
            set
            {
                if (this.wrapText == value)
                    return;

                // Undefined enum values throw before the field changes.
                if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
                    throw new InvalidEnumArgumentException("value", (int)value,
                        typeof(DefaultableBoolean));

                this.wrapText = value;
                this.NotifyPropChange(StatusBarPropertyIds.WrapText);
            }
        }
        #endregion //WrapText

        #region FormatInfo
        /// <summary>
        /// Gets\sets the default format provider with which to format text.
        /// </summary>
        /// <remarks>
        /// <p class="body">If FormatInfo is set to a null reference (Nothing in Visual Basic), the <see cref="UltraStatusBar.FormatInfo"/> property,
        /// which defaults to <see cref="System.Globalization.CultureInfo.CurrentCulture"/>, will be used.</p>
        /// <p class="body">This property can be reset to its default value by calling the <see cref="ResetFormatInfo"/> method.</p>
        /// <p class="body">Note, this property is not persisted.</p>
        /// </remarks>
        [Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
        public IFormatProvider FormatInfo
        {
            get
            {
                return this.formatInfo;
            }
            set
            {
                // Number and date text depends on the provider, so the text size is remeasured and
                // an existing progress info receives the new provider too.
                if ( this.formatInfo != value )
                {
                    this.formatInfo = value;
                    this.InvalidateTextSize();
                    if ( null != this.progressBarInfo )
                    {
                        this.progressBarInfo.FormatInfo = value;
                    }
                    this.NotifyPropChange( StatusBarPropertyIds.FormatInfo );
					
				}
            }
        }
        #endregion //FormatInfo
        #endregion // Private\Internal Properties

		#endregion Public Methods and Properties

		#region UltraStatusPanelTypeConverter
		/// <summary>
		/// TypeConverter for <see cref="UltraStatusPanel"/>
		/// </summary>
		public sealed class UltraStatusPanelTypeConverter : TypeConverter
		{
			/// <summary>
			/// Returns whether this converter can convert the object to the specified type, using the specified context.
			/// </summary>
			/// <param name="context">An <see cref="ITypeDescriptorContext"/> that provides a format context.</param>
			/// <param name="destinationType">A <see cref="Type"/> that represents the type you want to convert to.</param>
			/// <returns>true if the specified value has a default value; otherwise false.</returns>
			public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
			{
				// Serialize using an instance descriptor and not a string converter.
				//
				if (destinationType == typeof(InstanceDescriptor))
					return true;

				return base.CanConvertTo (context, destinationType);
			}

			/// <summary>
			/// Converts an instance of a <see cref="UltraStatusPanel"/> class to an <see cref="InstanceDescriptor"/> instance.
			/// </summary>
			/// <param name="context">An <see cref="ITypeDescriptorContext"/> that provides a format context.</param>
			/// <param name="culture">An optional <see cref="CultureInfo"/>. If not supplied, the current culture is assumed.</param>
			/// <param name="value">The value to convert. This must be an instance of <see cref="UltraStatusPanel"/></param>
			/// <param name="destinationType">The <see cref="Type"/> to convert the value parameter to. This must be <see cref="InstanceDescriptor"/> type.</param>
			/// <returns>An <see cref="InstanceDescriptor"/> that can be used to persist the specified status panel.</returns>
			/// <exception cref="System.ArgumentNullException">is thrown is the destination type is not specified.</exception>
			public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
			{
				if (destinationType == null)
				{
					// A null destination type throws before any conversion is tried.
					throw new ArgumentNullException( SR.GetString("LE_V2_Exception_10") );
				}

				// For a panel value, describes the public parameterless constructor with no
				// arguments. Passing false marks the description as incomplete, so the designer
				// serializer also writes the panel's properties after creating it.
				if (destinationType == typeof(InstanceDescriptor) && value is UltraStatusPanel)
				{	
					Type type = typeof(UltraStatusPanel);
					ConstructorInfo ctor;

					Type[] types = new Type[] 
					{};
					ctor = type.GetConstructor(types);
					// If no parameterless constructor is found, the base converter handles the
					// request.
					if (ctor != null)
					{
						ConstructorInfo ci = ctor;
						object [] args = new object[]{};
						return new InstanceDescriptor(ci, args, false);
					}
				}

				return base.ConvertTo (context, culture, value, destinationType);
			}
		}
		#endregion //UltraStatusPanelTypeConverter
	}
}
