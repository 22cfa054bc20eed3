// Stands in for the node collection editor named in UltraTree's attributes (design time only).
using System.Drawing.Design;

namespace Infragistics.Win.UltraWinTree
{
	public class TreeNodeEditor : UITypeEditor
	{
	}
}
