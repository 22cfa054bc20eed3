/*
 * Shows a small borderless window holding a panning bitmap, placed at the mouse while an
 * UltraControlBase pans its content. The constructor hides the window, sizes it to 28 by 28 pixels
 * at the cursor and picks a bitmap from the two panning flags. The two setters reload the bitmap
 * only when a flag actually changes. MoveTo centres the window on a point and shows it, and
 * OnActivated passes activation back to the owning form, so that form stays the active window.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;

using Infragistics.Shared;

namespace Infragistics.Win
{
	#region PanningIndicator Class


	/// <summary>
	/// A borderless form that shows the panning indicator.
	/// </summary>
	internal class PanningIndicator : Form
	{
		/// <summary>
		/// Width and height in pixels; MoveTo halves it (28 &gt;&gt; 1 = 14) to centre the window
		/// on the mouse.
		/// </summary>
		private const int PanningFormSize = 28;
		private bool supportsVerticalPanning	= false;
		private bool supportsHorizontalPanning	= false;

		private UltraControlBase	owningControl	= null;

		/// <summary>
		/// True until the first MoveTo, which then does a one-time Show and Hide before positioning
		/// and clears it.
		/// </summary>
		private bool showCalled = true;

		#region Constructors

		/// <summary>
		/// Initializes a new PanningIndicator object.
		/// </summary>
		/// <param name="owningControl">The parent control</param>
		/// <param name="supportsVerticalPanning">Determines if the form supports vertical panning</param>
		/// <param name="supportsHorizontalPanning">Determines if the form supports horizontal panning</param>
		internal PanningIndicator( UltraControlBase owningControl , bool supportsVerticalPanning , bool supportsHorizontalPanning )
		{
			// set the form to be hidden
			this.Hide();

			// make sure it's not on the task bar
			this.ShowInTaskbar	= false;

			// A manual start position makes Windows Forms keep the location given by SetBounds
			// instead of choosing its own.
			this.StartPosition		= FormStartPosition.Manual;
			this.FormBorderStyle	= FormBorderStyle.None;

			// make the size 28x28
			this.Size = new Size( PanningIndicator.PanningFormSize , PanningIndicator.PanningFormSize );
			
			this.owningControl				= owningControl;
			
			this.supportsVerticalPanning	= supportsVerticalPanning;
			this.supportsHorizontalPanning	= supportsHorizontalPanning;

			// set the transparency color
			this.TransparencyKey	= Color.White;
			// set the back color to the transparency key color
			this.BackColor			= Color.White;

			//set the bounds explicitly
			this.SetBoundsCore( 0 , 0 , PanningIndicator.PanningFormSize , PanningIndicator.PanningFormSize ,	System.Windows.Forms.BoundsSpecified.Width |System.Windows.Forms.BoundsSpecified.Height );
			// Puts the top-left corner at the current cursor position; MoveTo later recentres the
			// window on the point it is given.
			this.SetBounds	  ( System.Windows.Forms.Cursor.Position.X , System.Windows.Forms.Cursor.Position.Y , PanningIndicator.PanningFormSize , PanningIndicator.PanningFormSize );			

			// Throws if neither panning direction is supported, because no bitmap is chosen in
			// that case.
			this.SetBackgroundBasedOnOrientation();
		}

		#endregion

		#region SupportsHorizontalPanning

		internal void SetSupportsHorizontalPanning( bool supportsHorizontalPanning )
		{
			if ( this.supportsHorizontalPanning != supportsHorizontalPanning )
			{
				this.supportsHorizontalPanning = supportsHorizontalPanning;
				this.SetBackgroundBasedOnOrientation();
			}
		}

		#endregion //SupportsHorizontalPanning

		#region SupportsVerticalPanning

		internal void SetSupportsVerticalPanning( bool supportsVerticalPanning )
		{
			if ( this.supportsVerticalPanning != supportsVerticalPanning )
			{
				this.supportsVerticalPanning = supportsVerticalPanning;
				this.SetBackgroundBasedOnOrientation();
			}
		}

		#endregion //SupportsVerticalPanning

		#region SetBackgroundBasedOnOrientation

		private void SetBackgroundBasedOnOrientation()
		{
			// The overload taking a Type looks the name up in that type's namespace, so the
			// bitmaps must be embedded next to UltraControlBase.
			System.Type anchorType = typeof( UltraControlBase );
			System.IO.Stream resourceStream = null;

			// Both flags pick the two-dimensional bitmap and a single flag picks its one-direction
			// bitmap; with both false the stream stays null.
			if ( this.supportsHorizontalPanning && this.supportsVerticalPanning )
				resourceStream = anchorType.Module.Assembly.GetManifestResourceStream( anchorType , "2DPanning.bmp" );
			else if ( this.supportsHorizontalPanning )
				resourceStream = anchorType.Module.Assembly.GetManifestResourceStream( anchorType , "HorizontalOnlyPanning.bmp" );
			else if ( this.supportsVerticalPanning )
				resourceStream = anchorType.Module.Assembly.GetManifestResourceStream( anchorType , "VerticalOnlyPanning.bmp" );
			
			if (resourceStream != null)
			{
				// White pixels of the bitmap show through, because White is the transparency key
				// set in the constructor.
				System.Drawing.Image oldImage = this.BackgroundImage;
				using ( resourceStream )
				using ( System.Drawing.Bitmap loaded = new System.Drawing.Bitmap(resourceStream) )
					this.BackgroundImage = new System.Drawing.Bitmap(loaded);
				if ( oldImage != null )
					oldImage.Dispose();
				return;
			}
			
			// Reached when no panning flag is set or the named resource is not in the assembly.
			throw new Exception(StringResources.GetString("LE_Exception_91"));
		}

		#endregion //SetBackgroundBasedOnOrientation

		#region MoveTo
		internal void MoveTo( System.Drawing.Point mouseLocation )
		{			
			if ( this.showCalled )
			{
				// Calling Show followed by Hide forces the 
				// Window Manager to calculate the correct position
				this.Show();
				this.Hide();
				this.showCalled = false;
			}

			System.Drawing.Point newLocation = mouseLocation;
			// Example: a mouse point of (100, 200) gives a top-left of (86, 186), which centres
			// the 28-pixel window on the mouse.
			newLocation.X -= PanningIndicator.PanningFormSize >> 1;
			newLocation.Y -= PanningIndicator.PanningFormSize >> 1;

			this.SetBounds( newLocation.X , newLocation.Y ,	
				PanningIndicator.PanningFormSize , PanningIndicator.PanningFormSize ,
				BoundsSpecified.All );

			this.Show();
		}
		#endregion

		#region OnActivated

		protected override void OnActivated(EventArgs e)
		{
			// if there is no owningControl return
			if ( this.owningControl == null )
				return;

			// Get the owning form
			System.Windows.Forms.Form owningForm = this.owningControl.FindForm();

			if ( owningForm == null )
				return;

			// activate the owning form and bring our window to the front
			owningForm.Activate();
			this.BringToFront();
		}

		#endregion //OnActivated
	}
	#endregion
}
