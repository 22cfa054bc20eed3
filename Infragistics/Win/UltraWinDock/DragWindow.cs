/*
 * An empty Form subclass; DragController makes it borderless and manually positioned when it
 * creates one.
 */
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock 
{
	#region DragWindow
	
	/// <summary>
	/// Borderless form used while a pane is being dragged.
	/// </summary>
	internal partial class DragWindow : Form
	{
		#region Constructor

		internal DragWindow( )
		{
		}

		#endregion Constructor
	}

	#endregion //DragWindow
}
