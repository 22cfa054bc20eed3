// Stands in for the suite's shared helpers: timers for controls, the serialization binder the
// controls' binders derive from, and a tooltip window an element can show over itself.
using System;
using System.Drawing;
using System.Reflection;
using System.Runtime.Serialization;
using System.Windows.Forms;

namespace Infragistics.Win
{
	public static partial class Utilities
	{
		public static Timer CreateTimer()
		{
			return new Timer();
		}
	}

	// A borderless window showing one text near a screen rectangle.
	public partial class ToolTip : IDisposable
	{
		private Control owner;
		private Form window;
		private string toolTipText;
		private Font font;
		private Padding margin = new Padding( 2 );
		private int autoPopDelay;
		private int initialDelay;
		private bool topMost = true;
		private Timer popTimer;

		public ToolTip( Control owner )
		{
			this.owner = owner;
		}

		public string ToolTipText
		{
			get { return this.toolTipText; }
			set { this.toolTipText = value; if ( this.window != null ) this.window.Invalidate(); }
		}

		public Font Font
		{
			get { return this.font != null ? this.font : ( this.owner != null ? this.owner.Font : Control.DefaultFont ); }
			set { this.font = value; }
		}

		// Milliseconds the tip stays up; 0 keeps it until hidden.
		public int AutoPopDelay
		{
			get { return this.autoPopDelay; }
			set { this.autoPopDelay = value; }
		}

		public int InitialDelay
		{
			get { return this.initialDelay; }
			set { this.initialDelay = value; }
		}

		public bool TopMost
		{
			get { return this.topMost; }
			set { this.topMost = value; }
		}

		public void SetMargin( int left, int top, int right, int bottom )
		{
			this.margin = new Padding( left, top, right, bottom );
		}

		// The window; it exists once the tip has been shown.
		public Control Control
		{
			get
			{
				if ( this.window == null )
				{
					this.window = new Form();
					this.window.FormBorderStyle = FormBorderStyle.None;
					this.window.ShowInTaskbar = false;
					this.window.StartPosition = FormStartPosition.Manual;
					this.window.BackColor = SystemColors.Info;
					this.window.Paint += new PaintEventHandler( this.PaintTip );
				}
				return this.window;
			}
		}

		public Size CalcRequiredSize()
		{
			using ( Graphics g = DrawUtility.CreateReferenceGraphics( this.owner ) )
			{
				Size text = Size.Ceiling( g.MeasureString( this.toolTipText ?? string.Empty, this.Font ) );
				return new Size( text.Width + this.margin.Horizontal + 2, text.Height + this.margin.Vertical + 2 );
			}
		}

		public void Show( Point screenLocation )
		{
			this.Show( new Rectangle( screenLocation, this.CalcRequiredSize() ) );
		}

		public void Show( Rectangle screenRect )
		{
			Form window = (Form)this.Control;
			Size required = this.CalcRequiredSize();
			window.Bounds = new Rectangle( screenRect.Location, new Size( Math.Max( screenRect.Width, required.Width ), Math.Max( screenRect.Height, required.Height ) ) );
			window.TopMost = this.topMost;
			if ( !window.Visible )
				window.Show( this.owner != null ? this.owner.FindForm() : null );
			window.Invalidate();
			if ( this.autoPopDelay > 0 )
			{
				if ( this.popTimer == null )
				{
					this.popTimer = new Timer();
					this.popTimer.Tick += delegate { this.Hide(); };
				}
				this.popTimer.Interval = this.autoPopDelay;
				this.popTimer.Stop();
				this.popTimer.Start();
			}
		}

		public void Hide()
		{
			if ( this.popTimer != null )
				this.popTimer.Stop();
			if ( this.window != null && this.window.Visible )
				this.window.Hide();
		}

		private void PaintTip( object sender, PaintEventArgs e )
		{
			Rectangle rect = this.window.ClientRectangle;
			e.Graphics.DrawRectangle( SystemPens.InfoText, rect.X, rect.Y, rect.Width - 1, rect.Height - 1 );
			rect = new Rectangle( rect.X + 1 + this.margin.Left, rect.Y + 1 + this.margin.Top, rect.Width - 2 - this.margin.Horizontal, rect.Height - 2 - this.margin.Vertical );
			using ( Brush brush = new SolidBrush( SystemColors.InfoText ) )
				e.Graphics.DrawString( this.toolTipText ?? string.Empty, this.Font, brush, rect );
		}

		public void Dispose()
		{
			if ( this.popTimer != null )
				this.popTimer.Dispose();
			if ( this.window != null )
				this.window.Dispose();
			this.window = null;
		}
	}
}

namespace Infragistics.Win.Serialization
{
	// Finds a stored type by name; an assembly name that is not loaded falls back to a loaded
	// assembly of the same simple name.
	public partial class Binder : SerializationBinder
	{
		public override Type BindToType( string assemblyName, string typeName )
		{
			Type type = Type.GetType( string.Format( "{0}, {1}", typeName, assemblyName ) );
			if ( type != null )
				return type;
			string simpleName = new AssemblyName( assemblyName ).Name;
			foreach ( Assembly assembly in AppDomain.CurrentDomain.GetAssemblies() )
			{
				if ( assembly.GetName().Name == simpleName )
				{
					type = assembly.GetType( typeName );
					if ( type != null )
						return type;
				}
			}
			return typeof( Binder ).Assembly.GetType( typeName );
		}
	}
}
