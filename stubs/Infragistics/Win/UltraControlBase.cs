// Stands in for the suite's control base: a Control that paints its ControlUIElement, routes mouse
// messages and keys into the element tree, reports property changes and raises element events.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Infragistics.Shared;

namespace Infragistics.Win
{
	public delegate void PropChangeEventHandler( PropChangeInfo propChange );

	public partial class PropertyChangedEventArgs : EventArgs
	{
		private PropChangeInfo changeInfo;

		public PropertyChangedEventArgs( PropChangeInfo changeInfo )
		{
			this.changeInfo = changeInfo;
		}

		public PropChangeInfo ChangeInfo { get { return this.changeInfo; } }
	}

	[AttributeUsage( AttributeTargets.Class )]
	public sealed partial class ControlNameAttribute : Attribute
	{
		public ControlNameAttribute( string name )
		{
		}
	}

	public partial class UltraControlDesigner : ControlDesigner
	{
	}

	public abstract partial class UltraControlBase : Control, IUltraControl
	{
		private bool supportThemes = true;
		private bool alphaBlendEnabled = true;
		private int updateCount;

		protected UltraControlBase()
		{
			this.SetStyle( ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.ResizeRedraw, true );
		}

		protected abstract ControlUIElementBase ControlUIElement { get; }

		public event EventHandler<PropertyChangedEventArgs> PropertyChanged;

		public event UIElementEventHandler MouseEnterElement;

		public event UIElementEventHandler MouseLeaveElement;

		[DefaultValue( true )]
		public bool SupportThemes
		{
			get { return this.supportThemes; }
			set
			{
				if ( value == this.supportThemes )
					return;
				this.supportThemes = value;
				this.NotifyPropChange( UltraControlPropIds.SupportThemes );
			}
		}

		[DefaultValue( true )]
		public bool AlphaBlendEnabled
		{
			get { return this.alphaBlendEnabled; }
			set
			{
				if ( value == this.alphaBlendEnabled )
					return;
				this.alphaBlendEnabled = value;
				this.NotifyPropChange( UltraControlPropIds.AlphaBlendEnabled );
			}
		}

		[Browsable( false )]
		public virtual bool IsFlatMode { get { return false; } }

		[Browsable( false )]
		public bool IsUpdating { get { return this.updateCount > 0; } }

		// Painting is held off between BeginUpdate and the matching EndUpdate.
		public void BeginUpdate()
		{
			this.updateCount++;
		}

		public void EndUpdate()
		{
			if ( this.updateCount > 0 && --this.updateCount == 0 )
				this.Invalidate();
		}

		public virtual ISelectionManager GetSelectionManager()
		{
			return this as ISelectionManager;
		}

		protected void NotifyPropChange( object propId )
		{
			this.NotifyPropChange( propId, null );
		}

		protected void NotifyPropChange( object propId, PropChangeInfo trigger )
		{
			this.OnPropertyChanged( new PropertyChangedEventArgs( new PropChangeInfo( this, propId, trigger ) ) );
		}

		protected virtual void OnPropertyChanged( PropertyChangedEventArgs e )
		{
			EventHandler<PropertyChangedEventArgs> handler = this.PropertyChanged;
			if ( handler != null )
				handler( this, e );
		}

		protected virtual void OnMouseEnterElement( UIElementEventArgs e )
		{
			UIElementEventHandler handler = this.MouseEnterElement;
			if ( handler != null )
				handler( this, e );
		}

		protected virtual void OnMouseLeaveElement( UIElementEventArgs e )
		{
			UIElementEventHandler handler = this.MouseLeaveElement;
			if ( handler != null )
				handler( this, e );
		}

		internal void FireMouseEnterElement( UIElement element )
		{
			this.OnMouseEnterElement( new UIElementEventArgs( element ) );
		}

		internal void FireMouseLeaveElement( UIElement element )
		{
			this.OnMouseLeaveElement( new UIElementEventArgs( element ) );
		}

		// At design time, whether a click at the point goes to the control rather than the designer.
		protected virtual bool IsPointDesignTimeActive( Point point )
		{
			return false;
		}

		bool IUltraControl.IsFlatMode { get { return this.IsFlatMode; } }

		protected override void OnPaint( PaintEventArgs e )
		{
			if ( !this.IsUpdating )
				this.ControlUIElement.Draw( e.Graphics, e.ClipRectangle, !this.GetStyle( ControlStyles.DoubleBuffer ), this.AlphaBlendEnabled );
			base.OnPaint( e );
		}

		protected override void OnResize( EventArgs e )
		{
			this.ControlUIElement.DirtyChildElements();
			base.OnResize( e );
		}

		protected override void OnMouseDown( MouseEventArgs e )
		{
			this.ControlUIElement.ProcessMouseDown( this, e );
			base.OnMouseDown( e );
		}

		protected override void OnMouseMove( MouseEventArgs e )
		{
			this.ControlUIElement.ProcessMouseMove( this, e );
			Cursor cursor = this.ControlUIElement.CurrentCursor;
			Cursor.Current = cursor != null ? cursor : this.Cursor;
			base.OnMouseMove( e );
		}

		protected override void OnMouseUp( MouseEventArgs e )
		{
			this.ControlUIElement.ProcessMouseUp( this, e );
			base.OnMouseUp( e );
		}

		protected override void OnDoubleClick( EventArgs e )
		{
			this.ControlUIElement.ProcessDoubleClick( this, e );
			base.OnDoubleClick( e );
		}

		protected override void OnMouseLeave( EventArgs e )
		{
			this.ControlUIElement.ProcessMouseLeave( this, e );
			base.OnMouseLeave( e );
		}

		protected override void OnMouseHover( EventArgs e )
		{
			this.ControlUIElement.ProcessMouseHover( this, e );
			base.OnMouseHover( e );
		}

		protected override void OnKeyDown( KeyEventArgs e )
		{
			base.OnKeyDown( e );
			if ( !e.Handled )
				this.ControlUIElement.ProcessKeyDown( this, e );
		}

		protected override void OnEnabledChanged( EventArgs e )
		{
			this.ControlUIElement.DirtyChildElements();
			base.OnEnabledChanged( e );
		}

		protected override void OnFontChanged( EventArgs e )
		{
			this.ControlUIElement.DirtyChildElements();
			base.OnFontChanged( e );
		}

		protected override void OnGotFocus( EventArgs e )
		{
			this.ControlUIElement.Invalidate();
			base.OnGotFocus( e );
		}

		protected override void OnLostFocus( EventArgs e )
		{
			this.ControlUIElement.Invalidate();
			base.OnLostFocus( e );
		}
	}
}
