// Stands in for the missing half of the partial Override: its constructors and ResetImageSize.
namespace Infragistics.Win.UltraWinTree
{
	public partial class Override
	{
		public Override() : this( null )
		{
		}

		public Override( UltraTree control )
		{
			this.control = control;
			this.imageSize = new System.Drawing.Size( -1, -1 );
		}

		public void ResetImageSize()
		{
			this.ImageSize = new System.Drawing.Size( -1, -1 );
		}
	}
}
