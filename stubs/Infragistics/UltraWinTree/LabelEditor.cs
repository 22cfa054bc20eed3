// Stands in for the two label-editor members the tree calls: placing the editor over the node's
// text and showing or hiding it.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
	internal partial class RestrictedTreeLabelEditor
	{
		// Loads the node's text and places the editor over it inside the tree.
		internal void BeginEdit( UltraTreeNode node )
		{
			UltraTree tree = (UltraTree)this.owner;

			this.Text = node.Text;
			this.Font = tree.Font;

			Rectangle rect = node.TextRectangle.IsEmpty ? node.Bounds : node.TextRectangle;
			int width = Math.Max( rect.Width + 20, 60 );
			this.Bounds = new Rectangle( rect.X, rect.Y, Math.Min( width, Math.Max( 60, tree.ClientSize.Width - rect.X ) ), rect.Height );

			tree.Controls.Add( this );
			this.LostFocus += new EventHandler( tree.HandleLabelEditLostFocus );
		}

		internal void MakeEditorVisible( bool visible )
		{
			UltraTree tree = (UltraTree)this.owner;

			if ( visible )
			{
				this.Visible = true;
				this.BringToFront();
				this.Focus();
				this.SelectAll();
				return;
			}

			this.LostFocus -= new EventHandler( tree.HandleLabelEditLostFocus );
			bool hadFocus = this.ContainsFocus;
			this.Visible = false;
			tree.Controls.Remove( this );

			if ( hadFocus )
				tree.Focus();
		}
	}
}
