/*
 * Computes border widths for element and button styles, first turning 3D styles into flat ones
 * when the owning control is printing or in flat mode, and uses those widths to shrink a button
 * rectangle so it clears its neighbours. It also aligns rectangles, reorients alignment and text
 * placement for vertical text, and paints solid, hatched and gradient backgrounds. Finally it
 * checks whether a control's form is active and inspects fonts. The width calculators always call
 * the Adjust methods before choosing widths, so every result reflects the flattened style. All
 * members are static, and the only shared state is one lazily created hidden form that serves as a
 * fallback drawing surface.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Drawing.Text;
using System.Security;
using System.Security.Permissions;

using Infragistics.Shared;

namespace Infragistics.Win
{
		[SuppressUnmanagedCodeSecurity]

	/// <summary>
	/// Draw utility class.
	/// </summary>
	public partial class DrawUtility
	{
		/// <summary>
		/// Used by the elliptical gradient to scale both axes of the rectangle; an ellipse with
		/// half-axes a√2 and b√2 passes exactly through the point (a, b), so the ellipse reaches
		/// the rectangle's corners.
		/// </summary>
		private const double SqrtTwo = 1.4142136;

		/// <summary>
		/// Set before the creation attempt, so the hidden form is attempted at most once, even when
		/// that attempt throws.
		/// </summary>
		private static bool s_ReferenceFormCreatingControl = false;
		/// <summary>
		/// Stays null if the Form constructor or CreateControl threw; callers of s_ReferenceForm
		/// must handle null.
		/// </summary>
		private static Form s_ReferenceFormInstance = null;

		private static Form s_ReferenceForm
		{
			get
			{
				// The unlocked check skips the lock on every call after the first; the second
				// check under the lock stops two threads from both creating a form.
				if ( ! s_ReferenceFormCreatingControl )
				{
					lock ( typeof( DrawUtility ) )
					{
						if ( ! s_ReferenceFormCreatingControl )
						{
							s_ReferenceFormCreatingControl = true;

							try
							{
								// The assert stays in effect until the getter returns, so the form
								// can be created even when callers lack the top-level window
								// permission.
								new UIPermission( UIPermissionWindow.SafeTopLevelWindows ).Assert( );

								s_ReferenceFormInstance = new Form( );
								// CreateControl forces the window handle to exist, which
								// CreateGraphics needs later.
								s_ReferenceFormInstance.CreateControl( );
							}
							catch ( Exception ) { }
						}
					}
				}

				return s_ReferenceFormInstance;
			}
		}

		/// <summary>
		/// Returns a Graphics object that can be used as a reference Graphics object by passing to TextRenderer and GraphicsUtils.
		/// If passed in control is non-null and created then control's Graphics is returned. 
		/// Otherwise the graphics of an internal reference form or of the desktop is returned,
		/// otherwise the graphics of the control's form, otherwise the graphics of the control itself.
		/// </summary>
		/// <param name="control">Control.</param>
		/// <returns></returns>
		public static Graphics CreateReferenceGraphics( Control control )
		{
			// First check if the passed in control is created, if it is then create
			// the graphics based off of it and return.
			//
			if ( null != control && control.Created && control.IsHandleCreated )
				return control.CreateGraphics( );

			// Tries, in order, the live control, the hidden reference form (or the desktop when
			// that form is null), the control's form, and finally the control itself.
			Graphics graphics = null;
			
			// Next try to create graphics based off of our local reference control.
			//
			try
			{
				// Graphics.FromHwnd with IntPtr.Zero gives a surface for the whole desktop when
				// the hidden form could not be made.
				if ( null != s_ReferenceForm )
					graphics = s_ReferenceForm.CreateGraphics( );
				else
					graphics = Graphics.FromHwnd( IntPtr.Zero );
			}
			catch ( Exception ) { }

			// Next try to get the graphics from passed in control's parent form.
			//
			if ( null == graphics )
			{
				// If this doesn't work then we take the safest options below.
				//
				try
				{
					// When control is null or FindForm returns null, the exception is caught and
					// graphics stays null, so the next fallback is tried.
					graphics = control.FindForm( ).CreateGraphics( );
				}
				catch ( Exception ) { }
			}

			// If none of the above worked out then try to create graphics off of passed in control.
			//
			if ( null == graphics && null != control )
				graphics = control.CreateGraphics( );

			// May be null if every attempt failed; any non-null result is a new Graphics object
			// that the caller must dispose.
			return graphics;
		}

		#region CalculateBorderWidths
        
		/// <summary>
		/// Used to calculate border widths
		/// </summary>
		/// <param name="style"></param>
		/// <returns></returns>
		public static UIElementBorderWidths CalculateBorderWidths( UIElementBorderStyle style )
		{
			// Passes all four sides and no element, so no flat or print adjustment is made.
			return DrawUtility.CalculateBorderWidths( style, ( Border3DSide.Bottom		|
															 Border3DSide.Left			|
															 Border3DSide.Right			|
															 Border3DSide.Top			),
															 null );
		}

		/// <summary>
		/// Used to calculate border widths
		/// </summary>
		/// <param name="style"></param>
		/// <param name="sides"></param>
		/// <returns></returns>
		public static UIElementBorderWidths CalculateBorderWidths( UIElementBorderStyle style,
			Border3DSide sides )
		{
			return DrawUtility.CalculateBorderWidths( style, sides, null );
		}

		/// <summary>
		/// Calculates the border widths for the specified border style and border sides.
		/// </summary>
		/// <param name="style">Border style.</param>
		/// <param name="sides">Border sides to calculate the widths for.</param>
		/// <param name="element">The ui element that the border style will be used for. Used to adjust the border style based on if the ControlElement is in flat mode or not.</param>
		/// <returns>Border widths.</returns>
		public static UIElementBorderWidths CalculateBorderWidths( UIElementBorderStyle style,
			Border3DSide sides, UIElement element )
		{
			// If the border style is either Inset, Raised, InsetSoft or RaisedSoft,
			// then change it to Solid if the control is in flat mode.
			//
			style = AdjustBorderStyle( style, element );

			// Styles not listed in the switch below, such as None, keep zero widths.
			UIElementBorderWidths borderWidths = new UIElementBorderWidths();

			// Cache the width and the height separately to display the dotted/thin border lines.
			//
			int width, height;
			width = height = 0;

			// Example: Inset gives 2 on each requested side, but for an element whose control is
			// flat or printing it has already become Solid and gives 1.
			switch ( style )
			{
				case UIElementBorderStyle.Dotted:
				case UIElementBorderStyle.Dashed:
				case UIElementBorderStyle.Solid:
					width = 1;
					height = 1;
					break;
				case UIElementBorderStyle.Inset:
				case UIElementBorderStyle.Raised:
				case UIElementBorderStyle.Etched:
					width = 2;
					height = 2;
					break;
				case UIElementBorderStyle.InsetSoft:
					width = 1;
					height = 1;
					break;
				case UIElementBorderStyle.RaisedSoft:
					width = 1;
					height = 1;
					break;
			}

			// Each side flag is tested on its own; for example, Raised with Left | Top gives Left
			// 2, Top 2, Right 0, Bottom 0. Every case sets width and height to the same value, so
			// it makes no difference which one a side takes.
			if ( 0 != ( (int)Border3DSide.Left & (int)sides ) )
				borderWidths.Left	= width;
			else
				borderWidths.Left = 0;

			if ( 0 != ( (int)Border3DSide.Top & (int)sides ) )
				borderWidths.Top	= height;
			else
				borderWidths.Top	= 0;

			if ( 0 != ( (int)Border3DSide.Right & (int)sides ) )
				borderWidths.Right	= height;
			else
				borderWidths.Right = 0;

			if ( 0 != ( (int)Border3DSide.Bottom & (int)sides ) )
				borderWidths.Bottom	= height;
			else
				borderWidths.Bottom = 0;

			return borderWidths;
		}

		/// <summary>
		/// Calculates the button border widths based on the specified parameters
		/// </summary>
		/// <param name="buttonStyle"></param>
		/// <param name="buttonState"></param>
		/// <returns></returns>
		public static UIElementBorderWidths CalculateButtonBorderWidths( UIElementButtonStyle buttonStyle, UIElementButtonState buttonState )
		{
			// Uses state 0, all four sides, no element and false, so the widths are those of an
			// idle, unadjusted button drawn with its real pen widths.
			return DrawUtility.CalculateButtonBorderWidths( buttonStyle, buttonState,
				( Border3DSide.Bottom		|
				  Border3DSide.Left			|
				  Border3DSide.Right		|
				  Border3DSide.Top			),
				null,
				false );
		}

		/// <summary>
		/// Calculates the button border widths based on the specified parameters.
		/// </summary>
		/// <param name="buttonStyle">Button style.</param>
		/// <param name="buttonState">Button state.</param>
		/// <param name="sides">Border sides to calculate the border widths for.</param>
		/// <param name="element">The ui element that this button border applies to. Used to adjust the button style based on if the ControlElement is in flat mode or not.</param>
		/// <returns>border widths.</returns>
		public static UIElementBorderWidths CalculateButtonBorderWidths( UIElementButtonStyle buttonStyle, 
			UIElementButtonState buttonState, Border3DSide sides, UIElement element,
			bool smallestInsideRect )
		{
			// The element parameter is used to adjust the button style if the border
			// style is Inset, Raised, InsetSoft or RaisedSoft and the ControlElement
			// is in flat mode.
			//
			buttonStyle = DrawUtility.AdjustedButtonStyle( buttonStyle, element );

			// Styles without a case below, such as Default when not flattened, keep zero widths.
			UIElementBorderWidths borderWidths = new UIElementBorderWidths();

			int width, height;
			width = height = 0;

			// When the Inactive flag is present the whole state is cleared to zero, so buttonDown
			// and buttonOver both read false and the idle widths apply.
			bool buttonEnabled = ( UIElementButtonState.Inactive == ( buttonState & UIElementButtonState.Inactive ) );

			if ( buttonEnabled )
				buttonState = 0;
			
			// The flags are tested by masking, so other bits in the state do not affect the
			// result.
			bool buttonDown = ( UIElementButtonState.MouseDown == ( buttonState & UIElementButtonState.MouseDown ) );
			bool buttonOver = ( UIElementButtonState.MouseOver == ( buttonState & UIElementButtonState.MouseOver ) );

			// Example for Popup without smallestInsideRect: idle gives 1, hovered or pressed alone
			// gives 2, and pressed while hovered gives 1.
			switch ( buttonStyle )
			{
				// Always use the up state border.
				//
				case UIElementButtonStyle.Button3DOldStyle:

					// Independent of both the state and smallestInsideRect.
					height = width = 2;
					break;

				case UIElementButtonStyle.Button:
				case UIElementButtonStyle.Button3D:

					// If we are calculating the smallest inside rect, then that means
					// we don't want to know the actual border pen widths. Instead we
					// want to know which rect to use to draw the border such that it
					// doesn't overlap with outside elements.
					//
					if ( smallestInsideRect )
						height = width = 2;
					else if ( buttonDown && buttonOver == true )
						height = width = 1;
					else
						height = width = 2;
					
					break;
				
				// smallestInsideRect returns the largest width this style can draw, 2, so the
				// rectangle fits every state.
				case UIElementButtonStyle.Popup:
				
					if ( smallestInsideRect )
						height = width = 2;
					else if ( buttonDown && buttonOver == true )
						height = width = 1;
					else if ( buttonDown || buttonOver )
						height = width = 2;
					else
						height = width = 1;
					break;
				
				// Unlike Popup there is no final else, so an idle PopupBorderless button gets 0.
				case UIElementButtonStyle.PopupBorderless:

					// If we are calculating the smallest inside rect, then that means
					// we don't want to know the actual border pen widths. Instead we
					// want to know which rect to use to draw the border such that it
					// doesn't overlap with outside elements.
					//
					if ( smallestInsideRect )
						height = width = 2;
					else if ( buttonDown && buttonOver == true )
						height = width = 1;
					else if ( buttonDown || buttonOver )
						height = width = 2;
					break;
				
				case UIElementButtonStyle.ButtonSoft:

					height = width = 1;
					break;

				case UIElementButtonStyle.Flat:

					height = width = 1;
					break;

				// Idle FlatBorderless gets 0; any hover, press or the smallest-inside-rect request
				// gives 1.
				case UIElementButtonStyle.FlatBorderless:

					// If we are calculating the smallest inside rect, then that means
					// we don't want to know the actual border pen widths. Instead we
					// want to know which rect to use to draw the border such that it
					// doesn't overlap with outside elements.
					//
					if ( smallestInsideRect || buttonDown || buttonOver )
						height = width = 1;
					break;
				
				case UIElementButtonStyle.PopupSoft:

					height = width = 1;
					break;
				
				case UIElementButtonStyle.PopupSoftBorderless:

					// If we are calculating the smallest inside rect, then that means
					// we don't want to know the actual border pen widths. Instead we
					// want to know which rect to use to draw the border such that it
					// doesn't overlap with outside elements.
					//
					if ( smallestInsideRect || buttonDown || buttonOver )
						height = width = 1;
					break;
							
				// Idle gives 1; hover, press or the smallest-inside-rect request gives 2.
				case UIElementButtonStyle.ButtonSoftExtended:

					// If we are calculating the smallest inside rect, then that means
					// we don't want to know the actual border pen widths. Instead we
					// want to know which rect to use to draw the border such that it
					// doesn't overlap with outside elements.
					//
					if ( smallestInsideRect || buttonDown || buttonOver )
						height = width = 2;
					else
						height = width = 1;

					break;
				// This case ignores smallestInsideRect, so an idle toolbar button gives 0 even
				// when that flag is set.
				case UIElementButtonStyle.OfficeXPToolbarButton:
					if ( (buttonDown || buttonOver) )
						height = width = 1;
					break;
			}            

			// The sides are applied by the same masking as in CalculateBorderWidths.
			if ( 0 != ( (int)Border3DSide.Left & (int)sides ) )
				borderWidths.Left	= width;
			else
				borderWidths.Left = 0;

			if ( 0 != ( (int)Border3DSide.Top & (int)sides ) )
				borderWidths.Top = height;
			else
				borderWidths.Top = 0;

			if ( 0 != ( (int)Border3DSide.Right & (int)sides ) )
				borderWidths.Right	= height;
			else
				borderWidths.Right = 0;

			if ( 0 != ( (int)Border3DSide.Bottom & (int)sides ) )
				borderWidths.Bottom	= height;
			else
				borderWidths.Bottom = 0;

			return borderWidths;
		}
		
		#endregion //CalculateBorderWidths

		/// <summary>
		/// Based upon the button style and whether the given element has valid borders specified, calculates
		/// the client rect of the button which doesn't overlap with the adjacent elements which have transparent
		/// background. Basically it determined the inside rectangle between the button and adjacent elements.
		/// </summary>
		/// <param name="buttonStyle">Button style.</param>
		/// <param name="rect">Rectangle to calculate the client rect off of.</param>
		/// <param name="element">The ui element which to calculate the client rect for.</param>
		/// <returns>The client rect of the specified element.</returns>
		public static Rectangle CalculateSmallestButtonClientRect( UIElementButtonStyle buttonStyle, Rectangle rect, UIElement element )
		{
			// Without an element there are no border sides or flat mode to use, so the rectangle
			// is returned unchanged.
			if ( null == element )
				return rect;
			
			// State 0 together with the smallest-inside-rect flag asks for the widest border the
			// style can draw in any state; the element supplies the sides and the flat or print
			// adjustment.
			UIElementBorderWidths borderWidths = DrawUtility.CalculateButtonBorderWidths( buttonStyle, 0,
				element.BorderSides, element, true );

			// Example: rect (0,0,20,10) with 2 on all sides inflates by (-2,-2) to (2,2,16,6).
			if ( borderWidths.Left == borderWidths.Right && borderWidths.Top == borderWidths.Bottom )
			{
				rect.Inflate( -borderWidths.Left, -borderWidths.Top );
			}
			else
			{
				// Example: rect (0,0,20,10) with only Left 2 and Top 2 becomes (2,2,18,8); right
				// and bottom edges stay in place.
				if ( borderWidths.Left > 0 )
				{
					rect.Width -= borderWidths.Left;
					rect.X += borderWidths.Left;
				}

				if ( borderWidths.Top > 0 )
				{
					rect.Height -= borderWidths.Top;
					rect.Y += borderWidths.Top;
				}

				if ( borderWidths.Right > 0 )
					rect.Width -= borderWidths.Right;

				if ( borderWidths.Bottom > 0 )
					rect.Height -= borderWidths.Bottom;
			}

			return rect;
		}

		/// <summary>
		/// Adjusts the specified border style based in the element given.
		/// All border styles with a 3D appearance are changed to solid if we are 
		/// in flat mode or in printing mode. If not then the original style is
		/// returned back unchanged.
		/// </summary>
		/// <param name="borderStyle">The border style to adjust.</param>
		/// <param name="element">The uielement that the border is to be drawn for.</param>
		/// <returns>Adjusted border style value.</returns>
		public static UIElementBorderStyle AdjustBorderStyle( 
			UIElementBorderStyle borderStyle, UIElement element )
		{
			// Without an element or a ControlElement there is no flat or print mode to consult, so
			// the style is kept.
			if ( null == element || null == element.ControlElement )
				return borderStyle;

			// Printing and flat mode both count as flat.
			return DrawUtility.AdjustBorderStyle( borderStyle, 
				element.ControlElement.IsPrint || element.ControlElement.UltraControl.IsFlatMode );
		}

		/// <summary>
		/// Adjusts the specified border style based in the flat property.
		/// All border styles with a 3D appearance are changed to solid if flat
		/// is true. If not then the original style is returned back unchanged.
		/// </summary>
		/// <param name="borderStyle">The border style to adjust.</param>
		/// <param name="flat">True to adjust the border style for flat mode.</param>
		/// <returns>Adjusted border style value.</returns>
		public static UIElementBorderStyle AdjustBorderStyle(
			UIElementBorderStyle borderStyle, bool flat )
		{
			// Example: with flat true, Raised becomes Solid, while Dotted, Dashed and Solid are
			// returned unchanged.
			if ( flat )
			{
				switch ( borderStyle )
				{
					case UIElementBorderStyle.Inset:
					case UIElementBorderStyle.Raised:
					case UIElementBorderStyle.InsetSoft:
					case UIElementBorderStyle.RaisedSoft:
					case UIElementBorderStyle.Etched:
						return UIElementBorderStyle.Solid;
				}
			}

			return borderStyle;
		}

		/// <summary>
		/// Adjusts the specified button style based on the given element.
		/// All button styles with a 3D appearance are changed to flat if we
		/// are in flat mode or in print mode. If not then the original button
		/// style is returned back unchanged.
		/// </summary>
		/// <param name="buttonStyle">The button style to adjust.</param>
		/// <param name="element">The uielement that the button is to be drawn for</param>
		/// <returns>Adjusted button style value.</returns>
		public static UIElementButtonStyle AdjustedButtonStyle( 
			UIElementButtonStyle buttonStyle, UIElement element )
		{
			if ( null == element || null == element.ControlElement )
				return buttonStyle;

			return DrawUtility.AdjustedButtonStyle( buttonStyle, 
				element.ControlElement.IsPrint || element.ControlElement.UltraControl.IsFlatMode );
		}

		/// <summary>
		/// Adjusts the specified button style based if flat is true.
		/// All button styles with a 3D appearance are changed to flat if flat
		/// is true. If not then the original button style is returned back unchanged.
		/// </summary>
		/// <param name="buttonStyle">The button style to adjust.</param>
		/// <param name="flat">True to adjust fo flat mode.</param>
		/// <returns>Adjusted button style value.</returns>
		public static UIElementButtonStyle AdjustedButtonStyle(
			UIElementButtonStyle buttonStyle, bool flat )
		{
			// With flat false every style is kept as is.
			if ( !flat )
				return buttonStyle;

			// The 3D styles and Default become Flat, and Flat itself becomes FlatBorderless, so
			// applying this twice to Button yields FlatBorderless rather than Flat.
			switch ( buttonStyle )
			{
				case UIElementButtonStyle.Default:
				case UIElementButtonStyle.Button:
				case UIElementButtonStyle.ButtonSoft:
				case UIElementButtonStyle.Popup:
				case UIElementButtonStyle.Button3D:
				case UIElementButtonStyle.Button3DOldStyle:

					return UIElementButtonStyle.Flat;

				case UIElementButtonStyle.Flat:
				case UIElementButtonStyle.PopupSoft:
				case UIElementButtonStyle.PopupBorderless:

					return UIElementButtonStyle.FlatBorderless;
			}

			return buttonStyle;
		}

		#region AdjustHAlign and AdjustVAlign
		/// <summary>
		/// Adjust the horizontal alignment
		/// </summary>
		/// <param name="hAlign"></param>
		/// <param name="InnerRect"></param>
		/// <param name="OuterRect"></param>
		public static void AdjustHAlign(HAlign hAlign, ref Rectangle InnerRect, Rectangle OuterRect)
		{
			// Adjust the horizontal alignment
			switch (hAlign) 
			{
				// Left and any unlisted value share this branch; only X changes, and the width is
				// never touched.
				case HAlign.Left:
				default:
					InnerRect.X = OuterRect.X;
					break;
				case HAlign.Center:
					// Example: outer X 10, width 100 and inner width 31 give X = 10 + 69/2 = 44
					// with integer division; when the inner rectangle is wider than the outer one,
					// the offset is negative.
					InnerRect.X = OuterRect.Left + (OuterRect.Width - InnerRect.Width)/2;
					break;				
				case HAlign.Right:
					// Example: with the same numbers, Right gives X = 110 - 31 = 79.
					InnerRect.X = OuterRect.Right - InnerRect.Width;
					break;
			}
		}

		/// <summary>
		/// Adjust the Vertical alignment
		/// </summary>
		/// <param name="vAlign"></param>
		/// <param name="InnerRect"></param>
		/// <param name="OuterRect"></param>
		public static void AdjustVAlign(VAlign vAlign, ref Rectangle InnerRect, Rectangle OuterRect)
		{
			// Adjust the Vertical alignment
			switch (vAlign) 
			{
				// Top and any unlisted value share this branch; only Y changes.
				case VAlign.Top:
				default:
					InnerRect.Y = OuterRect.Y;
					break;
				case VAlign.Middle:
					// Example: outer Y 0, height 20 and inner height 7 give Y = 13/2 = 6.
					InnerRect.Y = OuterRect.Y + (OuterRect.Height - InnerRect.Height)/2;
					break;				
				case VAlign.Bottom:
					InnerRect.Y = OuterRect.Bottom - InnerRect.Height;
					break;
			}
		}					
		#endregion	//AdjustHAlign and AdjustVAlign
		
		#region DrawBackColor
		/// <summary>
		/// Draw Background of the element with specified back colors
		/// </summary>
		/// <param name="graphics"></param>
		/// <param name="appearanceData"></param>
		/// <param name="rect"></param>
		/// <param name="invalidRect"></param>
		/// <param name="enabled"></param>
		public static void DrawBackColor(  Graphics graphics, ref AppearanceData appearanceData, 
			Rectangle rect, Rectangle invalidRect, bool enabled )
		{
			// Passing a null cache means every brush is created and disposed within
			// FillBackground.
			FillBackground( graphics, ref appearanceData, rect, invalidRect, enabled, null );
		}

		/// <summary>
		/// Paints invalidRect with a solid or hatched brush, or paints the part of rect that lies
		/// inside invalidRect with a gradient brush. When drawCache is given, solid and hatch
		/// brushes come from it and stay owned by it.
		/// </summary>
		internal static void FillBackground( Graphics graphics, ref AppearanceData appearanceData,
			Rectangle rect, Rectangle invalidRect, bool enabled, DrawCache drawCache )
		{
			// Throws before any colour is read, so a null graphics never reaches the painting
			// calls.
			if ( null == graphics )
				throw new ArgumentNullException( StringResources.GetString("LE_ArgumentNullException_9") );

			Color backColor = appearanceData.GetBackColor(enabled);
			Color backColor2 = appearanceData.GetBackColor2(enabled);

            // If the gradient style is None or Default, the two colours are equal, or the second
            // colour is Empty, gradients are skipped; that branch paints with a solid or hatch
            // brush and always returns.
            Brush brush;

			// First check for the several special cases. If none of these apply then
			// draw the gradient if needed.
            //
            #region Background Color not defined
            if ( ( GradientStyle.None	== appearanceData.BackGradientStyle ) ||
                   GradientStyle.Default == appearanceData.BackGradientStyle ||
                    backColor == backColor2 ||
                    Color.Empty == backColor2 )
            {
                // A hatch needs two different colours, so equal or empty second colours fall back
                // to a solid fill of backColor.
                if ( ( BackHatchStyle.None == appearanceData.BackHatchStyle ) ||
                    BackHatchStyle.Default == appearanceData.BackHatchStyle ||
                    backColor == backColor2 ||
                    Color.Empty == backColor2 )
                {
                    // Since if both the back color are the same and there is a hatching style,
                    // we would use the back color to draw the hatching lines and it wouldn't
                    // show.
                    //					
                    brush = null;

					// A brush from drawCache is not disposed here, because the cache owns it.
					if ( drawCache != null )
						brush = drawCache.GetSolidBrush( backColor );
					else
					{
						// Colours are used as they are: Mono's GetNearestColor answers transparent
						// black.
						brush = new SolidBrush(backColor);
					}

					if ( brush != null )
                    {
                        // The solid fill covers all of invalidRect, not only its overlap with
                        // rect.
                        graphics.FillRectangle( brush, invalidRect );                    

						// If in draw cache mode then don't dispose off the brush. The draw cache
						// code will dispose off the cached brushes.
						//
						if ( drawCache == null )
						{
							brush.Dispose();
							brush = null;
						}
					}
				}
				else
				{
					// Use the GetHatchStyle method to ensure the hatch style value is valid
					HatchBrush hatchBrush			= null;
					HatchStyle hatchStyle			= AppearanceData.ConvertToHatchStyle(appearanceData.BackHatchStyle);

					// backColor draws the hatch lines and backColor2 the background between them.
					Color foreColor					= backColor;

					Color bgColor					= backColor2;


					if ( drawCache != null )
						hatchBrush = drawCache.GetHatchBrush(hatchStyle, foreColor, bgColor);
					else
						hatchBrush	= new HatchBrush( hatchStyle,
														foreColor,
														bgColor );
                        
					if ( hatchBrush != null )
					{
						graphics.FillRectangle( hatchBrush, invalidRect );

						// If in draw cache mode then don't dispose off the brush. The draw cache
						// code will dispose off the cached brushes.
						//
						if ( drawCache == null )
							hatchBrush.Dispose();
					}
				}

				// Returning here keeps the gradient code below from running after a solid or
				// hatched fill.
				return;
			}
			#endregion	//Background Color not defined	

			#region gradient based on back gradient style
			
			Brush brush1 = null;
			Brush topBrush = null;

			// Keeps the unmodified rect; it is later clipped to invalidRect and is the only area
			// the gradient paints.
			Rectangle backgroundRect = rect;
			Rectangle topRegion = Rectangle.Empty;
			
			GraphicsPath graphicsPath = null;
			
			// The finally block disposes the brush and path on every exit, including the default
			// return and any exception.
			try
			{
				double maxMidLeft; 
				int maxDistFromCenter;
				Rectangle largerCircleRect;
				int lgDim, smDim;
				
				switch (appearanceData.BackGradientStyle)
				{
					case GradientStyle.BackwardDiagonal:
                        // The brush rectangle is one pixel larger on each side and rect is
                        // restored afterwards; for example, (10,10,20,20) yields a brush over
                        // (9,9,22,22).
                        rect.Inflate( 1, 1 );
						brush1 =  new LinearGradientBrush( rect, backColor, backColor2, 
							LinearGradientMode.BackwardDiagonal );                            
                        rect.Inflate( -1, -1 );
                        break;
					case GradientStyle.ForwardDiagonal:
                        rect.Inflate( 1, 1 );
						brush1 =  new LinearGradientBrush( rect, backColor, backColor2, 
							LinearGradientMode.ForwardDiagonal );										                            
                        rect.Inflate( -1, -1 );
                        break;
					case GradientStyle.Horizontal:
                        rect.Inflate( 1, 1 );
						brush1 =  new LinearGradientBrush(rect, backColor, backColor2, LinearGradientMode.Horizontal );							
                        rect.Inflate( -1, -1 );
                        break;
					case GradientStyle.Vertical:
                        rect.Inflate( 1, 1 );
						brush1 =  new LinearGradientBrush(rect, backColor, backColor2, LinearGradientMode.Vertical );							
                        rect.Inflate( -1, -1 );
                        break;
					// The bump brushes are built on backgroundRect, the unchanged rectangle, so
					// the inflate pair here has no net effect; an angle of 90 runs the gradient
					// vertically.
					case GradientStyle.VerticalBump:
                        rect.Inflate( 1, 1 );
						LinearGradientBrush lgb = new LinearGradientBrush( backgroundRect, backColor, backColor2, 90.0f, true);
						// With focus 0.5 and scale 1, backColor2 lies along the middle and
						// backColor at both edges.
						lgb.SetBlendTriangularShape(.5f, 1.0f );
						brush1 = lgb;
                        rect.Inflate( -1, -1 );
						break;
					case GradientStyle.HorizontalBump:
                        rect.Inflate( 1, 1 );
						// An angle of 0 runs the bump left to right, peaking at the horizontal
						// middle.
						brush1 = new LinearGradientBrush( backgroundRect, backColor, backColor2, 0.0f, true);
						((LinearGradientBrush)brush1).SetBlendTriangularShape(.5f, 1.0f );
                        rect.Inflate( -1, -1 );
						break;
					case GradientStyle.Circular:
					case GradientStyle.Rectangular:
					case GradientStyle.Elliptical:
                        // The path is disposed in the finally block after the brush has been used.
                        graphicsPath = new GraphicsPath();
						
						switch (appearanceData.BackGradientStyle)
						{
							case GradientStyle.Circular:

								// Example: a 30 by 40 rect has diagonal 50, so maxMidLeft is 52
								// and the rect is inflated by (11, 6) to a 52 by 52 circle on the
								// same centre that covers all four corners.
								maxDistFromCenter = (int) Math.Sqrt( (double) rect.Width * (double) rect.Width +
									(double) rect.Height * (double) rect.Height);
								maxMidLeft = maxDistFromCenter + 2;
								largerCircleRect = rect;
								largerCircleRect.Inflate((int) ((maxMidLeft - rect.Width)/2), 
									(int) ((maxMidLeft - rect.Height)/2 ));

								graphicsPath.AddEllipse(largerCircleRect );
								break;
							case GradientStyle.Rectangular:
								graphicsPath.AddRectangle( rect );
								break;
							case GradientStyle.Elliptical:		 
								Rectangle ellipseRect = rect;

								// Example: a 30 by 40 rect gives smDim (int)56.57 + 2 = 58 and
								// lgDim (int)42.43 + 2 = 44, so inflating by (7, 9) gives a 44 by
								// 58 ellipse on the same centre; the division by 2 is integer.
								smDim = (int)(rect.Height * SqrtTwo) + 2;
								lgDim = (int)(rect.Width  * SqrtTwo) + 2;
							
								ellipseRect.Inflate( (int) ((lgDim - rect.Width)/2), 
									(int)((smDim - rect.Height)/2 ));

								graphicsPath.AddEllipse( ellipseRect );
								break;
						}
						// Colour runs from backColor at the centre to backColor2 at the path edge.
						PathGradientBrush pathBrush = new PathGradientBrush( graphicsPath );
						brush1 = pathBrush;

						pathBrush.CenterColor = backColor;
						pathBrush.SurroundColors = new Color[1] { backColor2 };
						// Integer division places the centre on a whole pixel, for example 10 +
						// 25/2 = 22 for X 10 and width 25.
						pathBrush.CenterPoint = new PointF( rect.Left + rect.Width / 2, rect.Top + rect.Height / 2 );
						break;
					default:
						// Any other gradient style paints nothing; the finally block still runs.
						return;
				}

				// Painting only the overlap with invalidRect keeps the fill inside both the
				// element and the area being repainted.
				backgroundRect.Intersect(invalidRect); 				
				if ( !backgroundRect.IsEmpty )
					graphics.FillRectangle( brush1, backgroundRect );

				if ( topBrush != null )
				{
					topRegion.Intersect( invalidRect );
					if ( !topRegion.IsEmpty)
						graphics.FillRectangle( topBrush, topRegion );
				}
			}
			finally
			{
				if ( brush1 != null )
					brush1.Dispose();
				if ( topBrush != null )
					topBrush.Dispose();
				if ( graphicsPath != null )
					graphicsPath.Dispose();
			}
			#endregion gradient based on back gradient style
		}
		#endregion	//DrawBackColor

		#region IsControlInActiveForm
		/// <summary>
		/// Returns true when the control's form is the application's active form, that form's
		/// active MDI child, or a form further up the active form's ParentForm chain. A null
		/// control throws; any exception during the checks returns true.
		/// </summary>
		internal static bool IsControlInActiveForm(Control control)
		{
			if (control == null)
				throw new System.ArgumentNullException(StringResources.GetString("LE_System.ArgumentNullException_10"));			

			try
			{
				Form activeWinForm = System.Windows.Forms.Form.ActiveForm;
				
				// With no active form in the application, no control can be in it.
				if (activeWinForm == null)
					return false;

				Form topLevelForm = control.FindForm();
				if (activeWinForm == topLevelForm)
					return true;

				// An MDI parent is the active form while a child inside it is in use, so the
				// active child is compared as well.
				if (activeWinForm.IsMdiContainer)
				{
					if (activeWinForm.ActiveMdiChild == topLevelForm)
						return true;
				}

				// Walks up from the active form through each ParentForm until the chain ends.
				Form curForm			= activeWinForm;
				while (curForm != null)
				{
					if (curForm.ParentForm == topLevelForm)
						return true;

					curForm	= curForm.ParentForm;
				}

				return false;

			}
			catch
			{
				return true;
			}
		}
		#endregion //IsControlInActiveForm

		#region VerticalTranslateAlignment
		/// <summary>
		/// Translates the passed-in perffered alignments such that the text is drawn vertically.
		/// </summary>
		/// <param name="halign">Returns a translated horizontal alignment</param>
		/// <param name="valign">Returns a translated vertical alignment</param>
		public static void VerticalTranslateAlignment( ref HAlign halign, ref VAlign valign )
		{
			// Uses the non-rotated layout mapping.
			VerticalTranslateAlignment( ref halign, ref valign, false );
		}

		/// <summary>
		/// Translates the passed-in perffered alignments such that the text is drawn vertically.
		/// </summary>
		/// <param name="halign">Returns a translated horizontal alignment</param>
		/// <param name="valign">Returns a translated vertical alignment</param>
		/// <param name="rotated">True if getting vertical text aligned from a rotated layout, false if getting vertical text alignment from a horizontal layout.</param>
		public static void VerticalTranslateAlignment( ref HAlign halign, ref VAlign valign, bool rotated )
		{
			// Saved because halign is overwritten before the second switch reads it.
			HAlign origHAlign = halign;

			// Example, not rotated: Left with Top becomes Right with Top; rotated, the same input
			// becomes Left with Bottom.
			switch ( valign ) 
			{
				case VAlign.Bottom:
					halign = rotated ? HAlign.Right : HAlign.Left;
					break;
				case VAlign.Top:
					halign = rotated ? HAlign.Left : HAlign.Right;
					break;
				default:
				case VAlign.Middle:
					halign = HAlign.Center;
					break;
			}

			// Values other than Right and Center, including Default, map as Left does.
			switch ( origHAlign )
			{
				case HAlign.Right:
					valign = rotated ? VAlign.Top : VAlign.Bottom;
					break;
				default:
				case HAlign.Left:
					valign = rotated ? VAlign.Bottom : VAlign.Top;
					break;
				case HAlign.Center:
					valign = VAlign.Middle;
					break;
			}
		}
		#endregion // VerticalTranslateAlignment

		#region VerticalTranslateTextPlacement
		/// <summary>
		/// Translates the passed in text drawing placement ref param
		/// </summary>
		/// <param name="placement">Returns a translated TextPlacement</param>
		public static void VerticalTranslateTextPlacement( ref TextPlacement placement )
		{
			VerticalTranslateTextPlacement( ref placement, false );
		}

		/// <summary>
		/// Translates the passed in text drawing placement ref param
		/// </summary>
		/// <param name="placement">Returns a translated TextPlacement</param>
		/// <param name="rotated">True if the text was vertically aligned for a rotated element layout, false if it was vertically aligned for a horizontal element layout.</param>
		public static void VerticalTranslateTextPlacement( ref TextPlacement placement, bool rotated )
		{
			// Default is treated as RightOfImage, and values not listed are left unchanged; for
			// example, LeftOfImage becomes AboveImage, or BelowImage when rotated.
			switch ( placement )
			{
				case TextPlacement.LeftOfImage:
					placement = rotated ? TextPlacement.BelowImage : TextPlacement.AboveImage;
					break;
				case TextPlacement.Default:
				case TextPlacement.RightOfImage:       
					placement = rotated ? TextPlacement.AboveImage : TextPlacement.BelowImage;
					break;
				case TextPlacement.AboveImage:          
					placement = rotated ? TextPlacement.RightOfImage : TextPlacement.LeftOfImage;
					break;
				case TextPlacement.BelowImage:          
					placement = rotated ? TextPlacement.LeftOfImage : TextPlacement.RightOfImage;
					break;
			}
		}
		#endregion	// VerticalTranslateTextPlacement

		#region GetAppearanceImage
		internal static Image GetAppearanceImage( AppearanceData appearance, ImageList imageList )
		{			
			// Passes the image list straight to the appearance.
			return appearance.GetImage( imageList );
		}
		#endregion // GetAppearanceImage

		/// <summary>
		/// Returns false when the family has none of the regular, bold or italic styles, or when
		/// the converted LOGFONT character set field equals 2; otherwise returns true.
		/// </summary>
		internal static bool IsNonSymbolFont( string fontName )
		{
			// Create the font using the first available style of regular, bold or italic.
			// If none is available we return false.

			Font font = null;
			// The FontFamily constructor throws ArgumentException for a name it cannot find; this
			// call is outside the try block, so that exception reaches the caller.
			FontFamily aFamily = new FontFamily(fontName); 

			bool regOK = aFamily.IsStyleAvailable(FontStyle.Regular);
			bool boldOK = aFamily.IsStyleAvailable(FontStyle.Bold);
			bool italicOK = aFamily.IsStyleAvailable(FontStyle.Italic); 
			          
			// Tries regular first, then bold, then italic, each at 8.25 points.
			if (regOK)
			{
				font = new Font(fontName, 8.25f); 
			}
			else if (boldOK)
			{
				font = new Font(fontName, 8.25f, FontStyle.Bold);
			}
			else if (italicOK)
			{
				font = new Font(fontName, 8.25f, FontStyle.Italic);
			}
     
			// The family is disposed once the style checks are done and no longer needed.
			aFamily.Dispose();

			if (font == null)
				return false;


			NativeMethods.LogFontStruct lf = new NativeMethods.LogFontStruct(false);
     
			bool res = true;
			try
			{
				// ToLogFont fills lf from the font; if it throws, res stays true.
				font.ToLogFont((object) lf);
 
				if (lf.lfCharSet == 2)
					res			= false;
			}
			catch{}

			// Disposed on both paths, because the catch block swallows any conversion error.
			font.Dispose();
     
			return res;
		}
	}
}
