/*
 * Draws a color value as a row of pieces: a 20-pixel swatch on the left, the color's name as text,
 * and, when edit elements are included, a drop-down button on the right. While this element is the
 * one being edited and the control is not in design mode, the editor's text box is placed over the
 * text area instead of the text element. The color is read from the editor's value during edit and
 * from the owner's value otherwise. String values are parsed as hex or as color names, and
 * anything unusable falls back to the editor's DefaultColor. Clicking the button opens the
 * editor's tabbed color picker below the element. Closing it copies the chosen color back into the
 * editor and the text box.
 */
#region Using

using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using System.ComponentModel;

#endregion // Using

namespace Infragistics.Win
{
	/// <summary>
	/// Embeddable element that displays a color box, the color name and a drop down color picker.
	/// </summary>
	public class EmbeddableColorPickerUIElement : EmbeddableUIElementBase
	{
		#region Private Members

		/// <summary>
		/// Created lazily by ElementClickEventHandler so the button's ElementClick event is always
		/// given the same delegate instance.
		/// </summary>
		private UIElementEventHandler elementClickEventHandler = null;
		/// <summary>
		/// Created lazily by CloseUpEventHandler and passed to the drop-down manager, which calls
		/// closeUp when the picker closes.
		/// </summary>
		private System.EventHandler closeUpEventHandler = null;
		/// <summary>
		/// Created only when IncludeEditElements is true, so it stays null for elements without
		/// edit buttons.
		/// </summary>
		private ColorPickerDropDownButtonUIElement buttonElement = null;
		/// <summary>
		/// Created on the first layout and reused after that. It is a child element only when the
		/// text box is not covering it.
		/// </summary>
		private TextUIElement textElement = null;
		/// <summary>
		/// Created on the first layout. It is null until PositionChildElements runs, which
		/// GetMinimumSizeHelper depends on.
		/// </summary>
		private ColorBoxUIElement colorBoxUIElement = null;

		#endregion // Private Members

		#region Constructor

		/// <summary>
		/// Initializes a new EmbeddableColorPickerUIElement instance.
		/// </summary>
		/// <param name="parentElement">The parent UIElement</param>
		/// <param name="owner">The embeddable owner.</param>
		/// <param name="editor">The editor.</param>
		/// <param name="ownerContext">The controls object context.</param>
		/// <param name="includeEditElements">Specifies whether to include embeddable elements for the edit buttons.</param>
		/// <param name="reserveSpaceForEditElements">Specifies whether space will be reserved within the ValueArea for the embeddable buttons.</param>
		/// <param name="drawOuterBorders">Specifies whether the outer borders of the embeddable element should be drawn.</param>
		/// <param name="isToolTip">Specifies whether element is drawn in a tool tip.</param>
		public EmbeddableColorPickerUIElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip) : base(parentElement, owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip)
		{
		}

		#endregion // Constructor

		#region ColorPickerEditor

		internal ColorPickerEditor ColorPickerEditor
		{
			// Null if the editor is not a ColorPickerEditor. Almost every other member here
			// dereferences this without a check.
			get { return this.Editor as ColorPickerEditor; }
		}

		#endregion // ColorPickerEditor

		#region GetMinimumSize

		/// <summary>
		/// Gets the miminum size based on the font and measures the string to the left 
		/// of the drop down list button.
		/// </summary>
		public Size GetMinimumSize( )
		{
			// A reference graphics object is created for this control so text can be measured
			// outside of painting. It is disposed at the end of the method.
			Graphics graphics = DrawUtility.CreateReferenceGraphics( this.Control );

			AppearanceData dummyAppData = new AppearanceData( );
			// The font returned here is disposed once it has been measured. When it is null, the
			// control's own font is measured instead and is not disposed, because the control owns
			// it.
			Font dummyFont = dummyAppData.FontData.GetFont( this.Control.Font );

			Size retSize = new Size( 0, 0 );
			if ( null != dummyFont )
			{
				retSize = this.GetMinimumSizeHelper( dummyFont, graphics );
				dummyFont.Dispose( );
			}
			else
				retSize = this.GetMinimumSizeHelper( this.Control.Font, graphics );

			if ( null != graphics )
				graphics.Dispose( );

			return retSize;
		}

		private Size GetMinimumSizeHelper( Font font, Graphics graphics )
		{
			StringFormat sf = null;
			Size result = Size.Empty;

			try
			{
				// If no graphics object could be created, the result is an empty size, and the
				// swatch width is not added.
				if ( null == graphics )
					return Size.Empty;

				// NoWrap makes the name measure as one line, so the result is its full width on a
				// single line.
				sf = new StringFormat( StringFormatFlags.NoWrap );
				// Measures the name of the color currently shown, not a fixed string. Ceiling
				// rounds each dimension up: a measured 57.3 by 13.6 becomes 58 by 14.
				result = Size.Ceiling(
					graphics.MeasureString( 
						this.GetColorName( this.GetCurrentColor( ) ), 
						font, new PointF( 0f, 0f ), sf ) );
			}
			finally
			{
				if ( null != sf )
					sf.Dispose( );
			}

			// If ColorBoxUIElement is created then we are not in edit mode, add its rect as well to
			// the room we need as that's what will be outside of the editor.
			//
			if ( null != this.colorBoxUIElement )
				result.Width += this.colorBoxUIElement.Rect.Width;

			return result;
		}

		#endregion // GetMinimumSize

		#region OnMouseDown

		/// <summary>
		/// Called when mouse down is issued on this element.
		/// </summary>
		/// <param name="e">The mouse event args.</param>
		/// <param name="adjustableArea">The adjustable area.</param>
		/// <param name="captureMouseForElement">This parameter can be used to specify an UIElement instance to capture the mouse.</param>
		/// <returns>Returns whether to continue the message loop or not.</returns>
		protected override bool OnMouseDown( System.Windows.Forms.MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			// Every mouse down is reported to listeners. Returning true tells the caller to
			// continue the message loop, as the summary says.
			this.RaiseMouseDownEvent( this, e, true );

			return true;
		}

		#endregion // OnMouseDown

		#region OnDispose

		/// <summary>
		/// Called from the element's IDisposable::Dispose implementation to dispose of the element.
		/// </summary>
		protected override void OnDispose( )
		{
			// Each child is disposed and its field set to null. A later layout would then create
			// fresh children instead of reusing disposed ones.
			if ( null != this.buttonElement )
			{
				this.buttonElement.Dispose( );
				this.buttonElement = null;
			}

			if ( null != this.colorBoxUIElement )
			{
				this.colorBoxUIElement.Dispose( );
				this.colorBoxUIElement = null;
			}

			if ( null != this.textElement )
			{
				this.textElement.Dispose( );
				this.textElement = null;
			}

			// Dropping the cached delegates means any later use of the handler properties builds
			// new ones.
			this.elementClickEventHandler = null;
			this.closeUpEventHandler = null;

			base.OnDispose( );
		}

		#endregion // OnDispose

		#region InitAppearance

		/// <summary>
		/// Used to determine the resolved appearance to apply to the element if none of its elements 
		/// have taken over drawing responsibilites for a given UIElementDrawPhase.
		/// </summary>
		/// <param name="appearance">The AppearanceData structure class being resolved.</param>
		/// <param name="requestedProps">The appearance properties being requested.</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// If the element is in edit mode, designate it as being handled.
			if ( this.Editor.IsInEditMode && this.Editor.ElementBeingEdited == this )
			{
				// Set the flags to isolate the appearanace of the element's
				// border, background - we don't want the editor to take
				// over those.
				requestedProps &= ~AppearancePropFlags.BorderColor;
				requestedProps &= ~AppearancePropFlags.BackColor;
				requestedProps &= ~AppearancePropFlags.BackColor2;

				// Since we are drawing the background gray (when the editor is activated)
				// then we don't want the element to draw its gradient background
				// 
				appearance.BackGradientStyle = GradientStyle.None;
				
				// clear the hatch style too so unresolved appearances don't cause it to
				// get reset to the old appearance
				appearance.BackHatchStyle = BackHatchStyle.None;
			}

			// Runs whether or not the edit-mode branch ran. The owner therefore resolves only the
			// properties still requested, and in edit mode the border and back colors are left to
			// the editor.
			if ( null != this.Owner )
				this.Owner.ResolveAppearance( this.OwnerContext, ref appearance, ref requestedProps );
		}

		/// <summary>
		/// Same flag stripping as InitAppearance, but resolves a specific editor area with hot
		/// tracking off. It does nothing at all when there is no owner.
		/// </summary>
		internal void ResolveEditAppearance( EmbeddableEditorArea area, ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( null != this.Owner )
			{
				// If the element is in edit mode, designate it as being handled.
				if ( this.Editor.IsInEditMode && this.Editor.ElementBeingEdited == this )
				{
					// Set the flags to isolate the appearanace of the element's
					// border, background - we don't want the editor to take
					// over those.
					requestedProps &= ~AppearancePropFlags.BorderColor;
					requestedProps &= ~AppearancePropFlags.BackColor;
					requestedProps &= ~AppearancePropFlags.BackColor2;

					// Since we are drawing the background gray (when the editor is activated)
					// then we don't want the element to draw its gradient background
					// 
					appearance.BackGradientStyle = GradientStyle.None;
				
					// clear the hatch style too so unresolved appearances don't cause it to
					// get reset to the old appearance
					appearance.BackHatchStyle = BackHatchStyle.None;
				}

				// Uses the five-argument overload, which reaches the owner's six-argument form
				// with no custom area.
				this.Owner.ResolveAppearance( this.OwnerContext, ref appearance, ref requestedProps, area, false );
			}
		}

		#endregion // InitAppearance

		#region PositionChildElements

		/// <summary>
		/// Positions the child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			// Children are removed and added again on every layout, while the element objects
			// themselves are cached in fields and reused.
			this.ChildElements.Clear( );

			// Initialize the text element if it hasn't been initialized yet.
			//
			if ( null == this.textElement )
				this.textElement = new TextUIElement( this, string.Empty );

			// Initialize the color box ui element if not done so already.
			//
			if ( null == this.colorBoxUIElement )
				this.colorBoxUIElement = new ColorBoxUIElement( this );

			// Initialize the embeddable button if we need to and it isn't already
			// initd.
			//
			if ( this.IncludeEditElements && null == this.buttonElement )
			{
				this.buttonElement = new ColorPickerDropDownButtonUIElement( this );
				// Subscribed only once, at creation, because the enclosing check skips this block
				// when the button already exists.
				this.buttonElement.ElementClick += this.ElementClickEventHandler;
			}

			// Position the color box ui element in the left region.
			//
			Rectangle rect = this.RectInsideBorders;
			// Shrinks by one pixel on each side. For example, inner bounds of (0,0,200,20) become
			// (1,1,198,18).
			rect.Inflate( -1, -1 );

			// The swatch always gets a fixed width of 20 pixels. Continuing the example, it
			// occupies (1,1,20,18), ending at x=21.
			rect.Width = 20;
			this.colorBoxUIElement.Rect = rect;
			this.colorBoxUIElement.Color = this.GetCurrentColor( );

			Rectangle dropDownButtonRect = this.RectInsideBorders;

			// position the embeddable element in the right region
			//
			if ( this.IncludeEditElements )
			{
				// The button is as wide as a vertical scroll bar and spans the full inner height
				// without the one-pixel inset.
				dropDownButtonRect.Width = SystemInformation.VerticalScrollBarWidth;

				// Right-aligns the button. With a right edge of 200 and a width of 17, X becomes
				// 183.
				dropDownButtonRect.X = this.RectInsideBorders.Right - dropDownButtonRect.Width;
				this.buttonElement.Rect = dropDownButtonRect;
			}

			// position the text element within the left region.
			//
			Rectangle textRect = this.RectInsideBorders;

			// The text starts two pixels after the swatch: 21 + 2 = 23 in the example.
			textRect.X = rect.Right + 2;

			// The width leaves a two-pixel gap on each side. With a button: 183 - 21 - 4 = 158.
			// Without one: 200 - 20 - 4 = 176.
			if (this.IncludeEditElements)
				textRect.Width = dropDownButtonRect.Left - rect.Right - 4;
			else					
				textRect.Width = this.RectInsideBorders.Width - rect.Width - 4;

			this.textElement.Rect = textRect;
			
			// Vertically center the text.
			//
			this.textElement.TextVAlign = VAlign.Middle;

			// Set the text on the textUIElement
			//
			this.textElement.Text = this.GetColorName( this.GetCurrentColor( ) );

			// Reposition the text box if we are in edit mode.
			//
			if ( this.ColorPickerEditor.IsInEditMode && this.ColorPickerEditor.ElementBeingEdited == this && !this.Owner.DesignMode )
			{
				// Get the textbox from the editor
				EmbeddableTextBox textBox = this.ColorPickerEditor.TextBox;

				// if not in parents children collection, add it
				if ( ! this.Control.Controls.Contains(textBox))
					this.Control.Controls.Add( textBox);

				// Get the textbox's appearance.
				AppearanceData appData = new AppearanceData( );
				// Only these properties are requested for the text box, so the owner resolves
				// font, colors, alignment and cursor but not borders.
				AppearancePropFlags flags = AppearancePropFlags.BackColor  |

					AppearancePropFlags.ForeColor              |
					AppearancePropFlags.FontName               |
					AppearancePropFlags.TextHAlign             |
					AppearancePropFlags.TextVAlign             |
					AppearancePropFlags.FontBold               |
					AppearancePropFlags.FontItalic             |
					AppearancePropFlags.FontUnderline          |
					AppearancePropFlags.FontStrikeout          |
					AppearancePropFlags.FontSize               |
					AppearancePropFlags.Cursor;

				// Get the appearance for the text box from the owner.
				this.Owner.ResolveAppearance( this.OwnerContext, ref appData, ref flags, EmbeddableEditorArea.Text, this.IsHotTracking );
				// The text box takes on the owner's resolved appearance for the Text area, so it
				// matches the text it covers.
				textBox.ApplyAppearance( appData );

				// position the embeddable text box to handle in place editing.
				//
				int verticalOffset = (textRect.Height - textBox.Height) / 2;
				// Centers the text box vertically in the text area. For example, a 20-pixel area
				// and a 16-pixel box give an offset of (20 - 16) / 2 = 2. Integer division drops
				// any odd pixel.
				textRect.Y = textRect.Y + verticalOffset;
				textBox.Size = textRect.Size;
				// Moves the box two more pixels right after its size is taken, so the box extends
				// two pixels past the right edge of the text area.
				textRect.X += 2;
				textBox.Location = textRect.Location;
				textBox.Visible = true;

				// If the textbox doesn't have focus but its parent does, set the focus to the 
				// textbox.
				//
				if ( ! textBox.Focused && this.Control.Focused )
					textBox.Focus( );
			}
			else    // Otherwise add the text ui element to the child elements list.
				this.ChildElements.Add( this.textElement );

			// add the embeddable ui element the child collection - if needed.
			//
			if ( this.IncludeEditElements )
				this.ChildElements.Add( this.buttonElement );

			// Add the ColorUIElement to the child elements collection.
			//
			this.ChildElements.Add( this.colorBoxUIElement );

		}

		#endregion // PositionChildElements

		#region GetColorValue

		internal Color GetCurrentColor( )
		{
			return this.GetColorValue( false );
		}

		internal Color GetColorValue( bool ignoreEditValue )
		{
			// During edit, the editor's Value is cast directly to Color, so it must already hold a
			// Color. The owner's stored value is not consulted.
			if ( ! ignoreEditValue && this.ColorPickerEditor.IsInEditMode && this.ColorPickerEditor.ElementBeingEdited == this )
				return (Color) this.ColorPickerEditor.Value;

			// The colour starts as the editor's DefaultColor. It is replaced only when the owner's
			// value is a string or a Color. Values of any other type keep the default.
			object o = this.Owner.GetValue( this.OwnerContext );
			Color color = this.ColorPickerEditor.DefaultColor;

			try
			{
				// If the object is a string then convert the string to a color.
				//
				if ( null != o && o.GetType( ) == typeof( string ) )
				{
					// If the string is a hex color then parse it directly.
					//
					if ( this.ColorPickerEditor.IsHexString( (string)o ) )
					{
						// Hex strings are parsed by the editor and returned at once. The value is
						// a non-null string here, so the null and DBNull check below is not
						// needed.
						color = this.ColorPickerEditor.ParseHexColor( (string)o );
						return color;
					}

					TypeConverter converter = TypeDescriptor.GetConverter( typeof( Color ) );
					// Other strings go through the standard Color type converter. Names such as
					// "Red" are accepted. Strings the converter cannot handle throw, and the catch
					// below handles them.
					color = (Color) converter.ConvertFromString( (string) o );
				}
					// If the object is already in color then just assign it to the color.
				else if ( null != o && o.GetType( ) == typeof( Color ) )
					color = (Color) o;
			}
			catch
			{
				// Any exception while reading or parsing the value falls back to DefaultColor
				// instead of reaching the caller.
				color = this.ColorPickerEditor.DefaultColor;
			}

			// Null and DBNull both mean there is no stored color, so the default is shown.
			if ( null == o || o == DBNull.Value )
				return this.ColorPickerEditor.DefaultColor;

			return color;
		}

		#endregion // GetColorValue

		#region GetColorName

		/// <summary>
		/// Retrieves the color name.
		/// </summary>
		/// <param name="color">The color whose name to retrieve.</param>
		/// <returns>The color's name, or its red, green and blue components.</returns>
		public string GetColorName( Color color )
		{
			// Known, named and system colors show their name, for example "Red" or "Control".
			if ( color.IsKnownColor || color.IsNamedColor || color.IsSystemColor )
				return color.Name;

			// Any other color is shown as its decimal red, green and blue parts without alpha. For
			// example, an ARGB of (128, 10, 20, 30) gives "10, 20, 30".
			string rstring = color.R.ToString( );
			rstring += ", ";
			rstring += color.G.ToString( );
			rstring += ", ";
			rstring += color.B.ToString( );
			return rstring;
		}

		#endregion // GetColorName

		#region ElementClick

		private void ElementClick( object sender, UIElementEventArgs e )
		{
			// The drop-down anchor is the element's bottom-right corner, converted to screen
			// coordinates and moved two pixels down.
			Point  point = this.Control.PointToScreen(new Point(Rect.Right, Rect.Bottom));
			point.Y = point.Y +2;

			// The picker is seeded with the color currently shown, so it opens on that selection.
			this.ColorPickerEditor.TabbedColorPicker.Color = this.GetCurrentColor( );

			// The element's inner area, in screen coordinates, is the region the drop-down must
			// not cover. It is placed below that region.
			Rectangle excludeRect = this.Control.RectangleToScreen( this.RectInsideBorders );

			// drop it down
			DropDownManager.DropDown(this.Control,
				this.ColorPickerEditor.TabbedColorPicker,
				this.ColorPickerEditor.TextBox,
				this.CloseUpEventHandler,
				excludeRect,
				this.ColorPickerEditor.TabbedColorPicker.Size,
				point,
				true,
				true,
				true,
				false,
				DropDownPosition.BelowExclusionRect );
		}

		/// <summary>
		/// the close up event.
		/// </summary>
		private void closeUp( object sender, EventArgs e )
		{
			// Copies the picker's final color into the editor, then shows that color's name in the
			// text box.
			this.ColorPickerEditor.Color = this.ColorPickerEditor.TabbedColorPicker.Color;
			this.ColorPickerEditor.TextBox.Text = this.GetColorName( this.GetCurrentColor( ) );

			// Dirty the child elements so the new color is displayed.
			//
			this.DirtyChildElements( );
		}

		#endregion // ElementClick

		#region FormElementClickEventHandler

		private UIElementEventHandler ElementClickEventHandler
		{
			get
			{
				// Builds the delegate on first use and returns the cached instance after that.
				if ( this.elementClickEventHandler == null )
					this.elementClickEventHandler = new UIElementEventHandler( this.ElementClick );

				return this.elementClickEventHandler;
			}
		}

		#endregion // FormElementClickEventHandler

		#region FormDisposedEventHandler

		private System.EventHandler CloseUpEventHandler
		{
			get
			{
				// Same lazy caching as ElementClickEventHandler, for the close-up callback.
				if ( this.closeUpEventHandler == null )
					this.closeUpEventHandler = new EventHandler( this.closeUp );

				return this.closeUpEventHandler;
			}
		}

		#endregion // FormDisposedEventHandler

		#region CloseColorPicker

		internal void CloseColorPicker()
		{
			// The drop-down is closed through the manager, keyed by this element's control.
			DropDownManager.CloseDropDown(this.Control);
		}

		#endregion // CloseColorPicker

		#region ShowDropDown

		internal void ShowDropDown()
		{
			// Hands the request to the editor rather than opening the picker directly.
			this.ColorPickerEditor.DropDown();
		}

		#endregion // ShowDropDown

		#region ShowColorPickerDropDown

		/// <summary>
		/// The actual drop down logic
		/// </summary>
		internal void ShowColorPickerDropDown()
		{
			// Uses the same anchor, exclusion area and options as ElementClick. The picker's color
			// is not reset first, so it opens on whatever color it last held.
			Point  point = this.Control.PointToScreen(new Point(Rect.Right, Rect.Bottom));
			point.Y = point.Y +2;

			Rectangle excludeRect = this.Control.RectangleToScreen(this.RectInsideBorders);
			DropDownManager.DropDown( 
				this.Control,
				this.ColorPickerEditor.TabbedColorPicker,
				this.ColorPickerEditor.TextBox,
				this.CloseUpEventHandler,
				excludeRect,
				this.ColorPickerEditor.TabbedColorPicker.Size,
				point,
				true,
				true,
				true,
				false,
				DropDownPosition.BelowExclusionRect );
		}

		#endregion // ShowColorPickerDropDown

		#region IsDroppedDown

		internal bool IsDroppedDown
		{
			get
			{
				// Asks the manager whether a drop-down is open for this element's control.
				return DropDownManager.IsDroppedDown( this.Control );
			}
		}

		#endregion // IsDroppedDown
	}
}
