/*
 * Static drawing helpers for splitter grips. DrawMac9Lines fills a rectangle with alternating
 * light and dark 1-pixel lines. DrawVC6Lines draws two small raised bars centered across the
 * rectangle. Both skip empty rectangles, make their light and dark pens from one base color with
 * ControlPaint, and dispose the pens before returning.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Utility class that provides commonly shared functionality.
	/// </summary>
    public class Utilities
    {
		/// <summary>
		/// Draws a mac9 lines on the specified graphics object.
		/// </summary>
		/// <param name="g">The graphics object to draw in.</param>
		/// <param name="rect">The extent rectangle.</param>
		/// <param name="baseColor">The base color used to draw the lines.</param>
		/// <param name="vertical">Determines whether the lines are drawn vertically or horizontally.  
		/// True indicates drawing occurs in the no over the Left/Right coordinate, i.e. from the top 
		/// to the bottom side of the rectangle.  False indicates drawing occurs in the top 
		/// to bottom, i.e. from the left to the right side of the rectangle.</param>
		public static void DrawMac9Lines( Graphics g, Rectangle rect, Color baseColor, Boolean vertical )
		{
			// If either the width and height are 0, we can skip this routine
			//
			if ( 0 == rect.Width || 0 == rect.Height )
				return;
			
			// This routine uses the strongest shades on both sides: LightLight for light lines and
			// DarkDark for dark lines.
			Pen lightPen		= new Pen(ControlPaint.LightLight(baseColor));
			Pen darkPen			= new Pen(ControlPaint.DarkDark(baseColor));

			// If Vertical, draw vertically.  Left/Right -> Inherent to Control, 
			//
			int left = vertical ? rect.Left : rect.Top;
			int right = vertical ? rect.Right : rect.Bottom;

			// The lines appear a little ugly (and unaesthetically pleasing) when the extent 
			// of the line is uneven, this code adjusts the extent so the last line drawn in 
			// the edges that are uneven are white-to-non white.
			//
			if ( 0 != ( ( right - left ) % 2 ) )
				right -= 1; 

			// Remainder is the lowest bit of the left extent.
			//
			int remainder = ( left % 2 );
			// For example, with left 10 and right 15 the odd span trims right to 14. Lines are
			// then drawn at 10 and 12 (light) and at 11 and 13 (dark).
			for (int i = left; i < right; ++i)
			{
				// The pen depends on parity relative to left, so the first line is always light
				// whatever left's parity.
				Pen pen		= ( ( i % 2 ) != remainder ) ? darkPen : lightPen;
				if ( vertical )
				{
					// Dark lines run from one pixel in at each end (Top + 1 to Bottom - 1). Light
					// lines start at the edge and stop two short (Top to Bottom - 2), so each pair
					// is offset by one pixel.
					if ( ( i % 2 ) != remainder )
					{
						g.DrawLine( pen, i, rect.Top + 1, i, rect.Bottom - 1 );
					}
					else
					{
						g.DrawLine( pen, i, rect.Top, i, rect.Bottom - 2 );
					}
				}
				else
				{
					if ( ( i % 2 ) != remainder )
					{
						g.DrawLine( pen, rect.Left + 1, i, rect.Right - 1, i );
					} 
					else
					{
						g.DrawLine( pen, rect.Left, i, rect.Right - 2, i );
					}
				}
			}

			// Disposal of Objects ( GDI+ )
			lightPen.Dispose( );
			darkPen.Dispose();
		}


		/// <summary>
		/// Draws a vc6 splitter in the specified graphics object.
		/// </summary>
		/// <param name="g">The graphics object to draw in.</param>
		/// <param name="rect">The extent rectangle.</param>
		/// <param name="baseColor">The color of the line to shade.</param>
		/// <param name="vertical">Determines whether the splitter is drawn vertically or horizontally.  
		/// True indicates drawing occurs in the no over the Left/Right coordinate, i.e. from the top 
		/// to the bottom side of the rectangle.  False indicates drawing occurs in the top 
		/// to bottom, i.e. from the left to the right side of the rectangle.</param>
		public static void DrawVC6Lines( Graphics g, Rectangle rect, Color baseColor, Boolean vertical )
		{
			// If either the width and height are 0, we can skip this routine
			//
			if ( 0 == rect.Width || 0 == rect.Height )
				return;

			// Shrinking by one makes Right and Bottom address the last pixel inside the original
			// rectangle. The minimum-size checks then apply to this reduced size.
			rect.Width -= 1;
			rect.Height -= 1;

			// If the height is less than seven, we can skip this routine
			//
			if ( !vertical && 7 > rect.Height )
				return;

			// If the width is less than seven, we can skip this routine
			//
			if ( vertical && 7 > rect.Width )
				return;

			Rectangle workingSpace;
			if (vertical)
			{
				// A bar 2 wide spans three pixel columns (or rows in the horizontal case). Its
				// left and top edges are drawn light and its right and bottom edges dark, and it
				// runs the full length of the other axis.
				workingSpace = new Rectangle( rect.Left, rect.Top, 2, rect.Height ); 
			}
			else
			{
				workingSpace = new Rectangle( rect.Left, rect.Top, rect.Width, 2 ); 
			}

			// The first bar covers mid - 3 to mid - 1 and the second covers mid + 1 to mid + 3.
			// For example, a width of 7 from 0 gives mid 3, so the bars sit at 0-2 and 4-6, which
			// is the smallest size that fits.
			int mid = vertical ? rect.Left + rect.Width / 2 : rect.Top + rect.Height / 2;
			if (vertical)
				workingSpace.X = mid - 3;
			else
				workingSpace.Y = mid - 3;

			Pen lightPen = new Pen( ControlPaint.LightLight( baseColor ) );
			// Uses Dark instead of DarkDark, so these bars are shaded less deeply than the Mac9
			// lines.
			Pen darkPen = new Pen( ControlPaint.Dark( baseColor ) );
			// Skip over first two pixels
			//
			g.DrawLine( lightPen, workingSpace.Left, workingSpace.Top, workingSpace.Left, workingSpace.Bottom );
			g.DrawLine( darkPen, workingSpace.Right, workingSpace.Top, workingSpace.Right, workingSpace.Bottom );
			g.DrawLine( lightPen, workingSpace.Left, workingSpace.Top, workingSpace.Right, workingSpace.Top );
			g.DrawLine( darkPen, workingSpace.Left, workingSpace.Bottom, workingSpace.Right, workingSpace.Bottom );
			
			if (vertical)
				workingSpace.X = mid + 1;
			else
				workingSpace.Y = mid + 1;
			g.DrawLine( lightPen, workingSpace.Left, workingSpace.Top, workingSpace.Left, workingSpace.Bottom );
			g.DrawLine( darkPen, workingSpace.Right, workingSpace.Top, workingSpace.Right, workingSpace.Bottom );
			g.DrawLine( lightPen, workingSpace.Left, workingSpace.Top, workingSpace.Right, workingSpace.Top );
			g.DrawLine( darkPen, workingSpace.Left, workingSpace.Bottom, workingSpace.Right, workingSpace.Bottom );
			lightPen.Dispose( );
			darkPen.Dispose( );
		}
	}
}
