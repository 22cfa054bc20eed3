// Stands in for the suite's element tree: each element has a rectangle, a parent and children that
// it lays out on demand (VerifyChildElements calls PositionChildElements), paints in phases and
// hit-tests points to the innermost element.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
	public partial struct UIElementBorderWidths
	{
		public int Left, Top, Right, Bottom;
	}

	public partial struct MouseMessageInfo
	{
		public MouseButtons Buttons;
		public int X, Y, Clicks, Delta;

		public MouseMessageInfo( MouseEventArgs e )
		{
			this.Buttons = e.Button;
			this.X = e.X;
			this.Y = e.Y;
			this.Clicks = e.Clicks;
			this.Delta = e.Delta;
		}
	}

	public partial class UIElementEventArgs : EventArgs
	{
		private UIElement element;

		public UIElementEventArgs( UIElement element )
		{
			this.element = element;
		}

		public UIElement Element { get { return this.element; } }
	}

	public delegate void UIElementEventHandler( object sender, UIElementEventArgs e );

	// What an element paints with: the graphics, the area to repaint and its resolved appearance.
	public partial struct UIElementDrawParams
	{
		public Graphics Graphics;
		public Rectangle InvalidRect;
		public AppearanceData AppearanceData;
		public bool UsesThemes;
		public UIElement Element;
		public bool AlphaBlendEnabled;

		public void DrawBorders( UIElementBorderStyle borderStyle, Border3DSide sides, Color borderColor, Rectangle rect, Rectangle invalidRect )
		{
			UIElementBorderWidths widths = DrawUtility.CalculateBorderWidths( borderStyle, sides, this.Element );
			if ( widths.Left == 0 && widths.Top == 0 && widths.Right == 0 && widths.Bottom == 0 )
				return;
			if ( !rect.IntersectsWith( invalidRect ) )
				return;
			borderStyle = DrawUtility.AdjustBorderStyle( borderStyle, this.Element );
			Color baseColor = this.AppearanceData.BorderColor3DBase.IsEmpty ? SystemColors.Control : this.AppearanceData.BorderColor3DBase;
			switch ( borderStyle )
			{
				case UIElementBorderStyle.Inset:
					ControlPaint.DrawBorder3D( this.Graphics, rect, Border3DStyle.Sunken, sides );
					break;
				case UIElementBorderStyle.Raised:
					ControlPaint.DrawBorder3D( this.Graphics, rect, Border3DStyle.Raised, sides );
					break;
				case UIElementBorderStyle.Etched:
					ControlPaint.DrawBorder3D( this.Graphics, rect, Border3DStyle.Etched, sides );
					break;
				case UIElementBorderStyle.InsetSoft:
				case UIElementBorderStyle.RaisedSoft:
					bool inset = borderStyle == UIElementBorderStyle.InsetSoft;
					using ( Pen dark = new Pen( ControlPaint.Dark( baseColor ) ) )
					using ( Pen light = new Pen( ControlPaint.LightLight( baseColor ) ) )
						DrawSides( this.Graphics, rect, sides, inset ? dark : light, inset ? light : dark );
					break;
				default:
					using ( Pen pen = new Pen( borderColor.IsEmpty ? SystemColors.WindowFrame : borderColor ) )
					{
						if ( borderStyle == UIElementBorderStyle.Dotted )
							pen.DashStyle = DashStyle.Dot;
						else if ( borderStyle == UIElementBorderStyle.Dashed )
							pen.DashStyle = DashStyle.Dash;
						DrawSides( this.Graphics, rect, sides, pen, pen );
					}
					break;
			}
		}

		private static void DrawSides( Graphics g, Rectangle rect, Border3DSide sides, Pen topLeft, Pen bottomRight )
		{
			int right = rect.Right - 1, bottom = rect.Bottom - 1;
			if ( ( sides & Border3DSide.Left ) != 0 ) g.DrawLine( topLeft, rect.Left, rect.Top, rect.Left, bottom );
			if ( ( sides & Border3DSide.Top ) != 0 ) g.DrawLine( topLeft, rect.Left, rect.Top, right, rect.Top );
			if ( ( sides & Border3DSide.Right ) != 0 ) g.DrawLine( bottomRight, right, rect.Top, right, bottom );
			if ( ( sides & Border3DSide.Bottom ) != 0 ) g.DrawLine( bottomRight, rect.Left, bottom, right, bottom );
		}
	}

	public partial class UIElementsCollection : IEnumerable
	{
		private ArrayList list;

		public UIElementsCollection()
		{
			this.list = new ArrayList();
		}

		public UIElementsCollection( int initialCapacity )
		{
			this.list = new ArrayList( initialCapacity );
		}

		public int Count { get { return this.list.Count; } }

		public UIElement this[int index] { get { return (UIElement)this.list[index]; } set { this.list[index] = value; } }

		public int Add( UIElement element )
		{
			return this.list.Add( element );
		}

		public void Insert( int index, UIElement element )
		{
			this.list.Insert( index, element );
		}

		public void Remove( UIElement element )
		{
			this.list.Remove( element );
		}

		public void RemoveAt( int index )
		{
			this.list.RemoveAt( index );
		}

		public bool Contains( UIElement element )
		{
			return this.list.Contains( element );
		}

		public int IndexOf( UIElement element )
		{
			return this.list.IndexOf( element );
		}

		public void Clear()
		{
			this.list.Clear();
		}

		public IEnumerator GetEnumerator()
		{
			return this.list.GetEnumerator();
		}
	}

	public abstract partial class UIElement : IDisposable
	{
		protected internal UIElement parentElement;
		protected UIElementsCollection childElementsCollection;
		protected Rectangle rectValue;
		protected bool childElementsCollectionDirty = true;
		private bool disposed;
		private bool isDrawing;
		private bool disabled;
		private object primaryContext;

		protected UIElement( UIElement parent )
		{
			this.parentElement = parent;
		}

		public UIElement Parent { get { return this.parentElement; } }

		public object PrimaryContext
		{
			get { return this.primaryContext; }
			set { this.primaryContext = value; }
		}

		public virtual Rectangle Rect
		{
			get { return this.rectValue; }
			set
			{
				if ( value == this.rectValue )
					return;
				this.rectValue = value;
				this.childElementsCollectionDirty = true;
			}
		}

		public UIElementsCollection ChildElements
		{
			get
			{
				if ( this.childElementsCollection == null )
					this.childElementsCollection = new UIElementsCollection();
				return this.childElementsCollection;
			}
		}

		public virtual ControlUIElementBase ControlElement
		{
			get { return this.parentElement != null ? this.parentElement.ControlElement : null; }
		}

		public virtual Control Control
		{
			get
			{
				ControlUIElementBase controlElement = this.ControlElement;
				return controlElement != null ? controlElement.Control : null;
			}
		}

		public bool Disposed { get { return this.disposed; } }

		public bool IsDrawing { get { return this.isDrawing; } }

		public virtual bool Enabled
		{
			get
			{
				if ( this.disabled )
					return false;
				if ( this.parentElement != null )
					return this.parentElement.Enabled;
				Control control = this.Control;
				return control == null || control.Enabled;
			}
			set { this.disabled = !value; }
		}

		public virtual UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.None; } }

		public virtual Border3DSide BorderSides { get { return Border3DSide.All; } }

		public virtual UIElementBorderWidths GetBorderWidths( UIElementBorderStyle borderStyle, Border3DSide sides )
		{
			return DrawUtility.CalculateBorderWidths( borderStyle, sides, this );
		}

		public virtual Rectangle RectInsideBorders
		{
			get
			{
				Rectangle rect = this.Rect;
				UIElementBorderWidths widths = this.GetBorderWidths( this.BorderStyle, this.BorderSides );
				rect.X += widths.Left;
				rect.Y += widths.Top;
				rect.Width -= widths.Left + widths.Right;
				rect.Height -= widths.Top + widths.Bottom;
				return rect;
			}
		}

		public virtual Cursor Cursor { get { return null; } }

		public virtual ISelectableItem SelectableItem { get { return null; } }

		public virtual bool Adjustable { get { return false; } }

		public virtual bool PointInAdjustableArea( Point point )
		{
			return false;
		}

		public virtual Cursor GetAdjustableCursor( Point point )
		{
			return null;
		}

		protected virtual bool ClipSelf { get { return false; } }

		protected virtual bool ClipChildren { get { return false; } }

		protected virtual Rectangle ClipRectChildren { get { return this.RectInsideBorders; } }

		internal Rectangle InternalClipRectChildren { get { return this.ClipRectChildren; } }

		// The part of the element that its clipping ancestors leave visible.
		public Rectangle ClipRect
		{
			get
			{
				Rectangle rect = this.Rect;
				for ( UIElement parent = this.parentElement; parent != null; parent = parent.parentElement )
				{
					if ( parent.ClipChildren )
						rect.Intersect( parent.ClipRectChildren );
				}
				return rect;
			}
		}

		protected virtual bool DrawsFocusRect { get { return false; } }

		protected virtual bool WantsMouseHoverNotification { get { return false; } }

		#region Context and tree navigation

		public object GetContext()
		{
			return this.primaryContext;
		}

		public object GetContext( Type type )
		{
			return this.GetContext( type, true );
		}

		public virtual object GetContext( Type type, bool checkParentElementContexts )
		{
			if ( this.primaryContext != null && ( type == null || type.IsInstanceOfType( this.primaryContext ) ) )
				return this.primaryContext;
			if ( checkParentElementContexts && this.parentElement != null )
				return this.parentElement.GetContext( type, true );
			return null;
		}

		public UIElement GetAncestor( Type type )
		{
			for ( UIElement parent = this.parentElement; parent != null; parent = parent.parentElement )
			{
				if ( type.IsInstanceOfType( parent ) )
					return parent;
			}
			return null;
		}

		public UIElement GetDescendant( Type type )
		{
			return this.GetDescendant( type, (object[])null );
		}

		public UIElement GetDescendant( Type type, object context )
		{
			return this.GetDescendant( type, context == null ? null : new object[] { context } );
		}

		// The first element below this one of the type whose context chain holds all the contexts.
		public UIElement GetDescendant( Type type, object[] contexts )
		{
			this.VerifyChildElements();
			if ( this.childElementsCollection == null )
				return null;
			foreach ( UIElement child in this.childElementsCollection )
			{
				if ( type.IsInstanceOfType( child ) && child.HasContexts( contexts ) )
					return child;
			}
			foreach ( UIElement child in this.childElementsCollection )
			{
				UIElement found = child.GetDescendant( type, contexts );
				if ( found != null )
					return found;
			}
			return null;
		}

		private bool HasContexts( object[] contexts )
		{
			if ( contexts == null )
				return true;
			foreach ( object context in contexts )
			{
				if ( context != null && this.GetContext( context.GetType(), true ) != context )
					return false;
			}
			return true;
		}

		// Finds an element of exactly this type in the collection, taking it out if asked.
		public static UIElement ExtractExistingElement( UIElementsCollection elements, Type type, bool remove )
		{
			if ( elements == null )
				return null;
			for ( int i = 0; i < elements.Count; i++ )
			{
				UIElement element = elements[i];
				if ( element != null && element.GetType() == type )
				{
					if ( remove )
						elements.RemoveAt( i );
					return element;
				}
			}
			return null;
		}

		public static Rectangle GetDeskTopWorkArea( Rectangle rect )
		{
			return Screen.GetWorkingArea( rect );
		}

		// The innermost element under the point; later children lie on top of earlier ones.
		public virtual UIElement ElementFromPoint( Point point )
		{
			if ( !this.Rect.Contains( point ) )
				return null;
			this.VerifyChildElements();
			if ( this.childElementsCollection != null && ( !this.ClipChildren || this.ClipRectChildren.Contains( point ) ) )
			{
				for ( int i = this.childElementsCollection.Count - 1; i >= 0; i-- )
				{
					UIElement found = this.childElementsCollection[i].ElementFromPoint( point );
					if ( found != null )
						return found;
				}
			}
			return this;
		}

		#endregion

		#region Layout

		protected virtual void PositionChildElements()
		{
		}

		public void VerifyChildElements()
		{
			this.VerifyChildElements( false );
		}

		public void VerifyChildElements( bool recursive )
		{
			this.VerifyChildElements( this.ControlElement, recursive );
		}

		// Lays the children out again if they were dirtied or the rectangle changed.
		protected internal virtual void VerifyChildElements( ControlUIElementBase controlElement, bool recursive )
		{
			if ( this.childElementsCollectionDirty )
			{
				this.childElementsCollectionDirty = false;
				this.PositionChildElements();
			}
			if ( recursive && this.childElementsCollection != null )
			{
				foreach ( UIElement child in this.childElementsCollection )
					child.VerifyChildElements( controlElement, true );
			}
		}

		public void DirtyChildElements()
		{
			this.DirtyChildElements( true );
		}

		public void DirtyChildElements( bool invalidate )
		{
			this.childElementsCollectionDirty = true;
			if ( invalidate )
				this.Invalidate();
		}

		public void Offset( int deltaX, int deltaY )
		{
			this.Offset( deltaX, deltaY, true );
		}

		public virtual void Offset( int deltaX, int deltaY, bool recursive )
		{
			this.rectValue.Offset( deltaX, deltaY );
			if ( recursive && this.childElementsCollection != null )
			{
				foreach ( UIElement child in this.childElementsCollection )
					child.Offset( deltaX, deltaY, true );
			}
		}

		public void Invalidate()
		{
			this.Invalidate( false );
		}

		public virtual void Invalidate( bool recalcRects )
		{
			if ( recalcRects )
				this.childElementsCollectionDirty = true;
			Control control = this.Control;
			if ( control != null && !control.IsDisposed )
				control.Invalidate( this.Rect );
		}

		#endregion

		#region Drawing

		protected virtual void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
		}

		// Resolves this element's appearance through its InitAppearance.
		internal void ResolveAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			this.InitAppearance( ref appearance, ref requestedProps );
		}

		protected virtual bool DrawTheme( ref UIElementDrawParams drawParams )
		{
			return false;
		}

		protected virtual void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			if ( drawParams.AppearanceData.GetBackColor( this.Enabled ).IsEmpty )
				return;
			DrawUtility.DrawBackColor( drawParams.Graphics, ref drawParams.AppearanceData, this.Rect, drawParams.InvalidRect, this.Enabled );
		}

		/// <summary>
		/// This stub ignores ImageBackgroundOrigin, so tiled, stretched and centred backgrounds are
		/// always placed inside this element's borders; the suite aligns the background image to
		/// the origin that the appearance names.
		/// </summary>
		protected virtual void DrawImageBackground( ref UIElementDrawParams drawParams )
		{
			Image image = drawParams.AppearanceData.ImageBackground;
			if ( image == null )
				return;
			Rectangle rect = this.RectInsideBorders;
			switch ( drawParams.AppearanceData.ImageBackgroundStyle )
			{
				case ImageBackgroundStyle.Stretched:
					drawParams.Graphics.DrawImage( image, rect );
					break;
				case ImageBackgroundStyle.Tiled:
					using ( TextureBrush brush = new TextureBrush( image ) )
					{
						brush.TranslateTransform( rect.X, rect.Y );
						drawParams.Graphics.FillRectangle( brush, Rectangle.Intersect( rect, drawParams.InvalidRect ) );
					}
					break;
				default:
					drawParams.Graphics.DrawImage( image, rect.X + ( rect.Width - image.Width ) / 2, rect.Y + ( rect.Height - image.Height ) / 2, image.Width, image.Height );
					break;
			}
		}

		protected virtual void DrawBorders( ref UIElementDrawParams drawParams )
		{
			drawParams.DrawBorders( this.BorderStyle, this.BorderSides, drawParams.AppearanceData.BorderColor, this.Rect, drawParams.InvalidRect );
		}

		protected virtual void DrawForeground( ref UIElementDrawParams drawParams )
		{
		}

		protected virtual void DrawChildElements( ref UIElementDrawParams drawParams )
		{
			if ( this.childElementsCollection == null || this.childElementsCollection.Count == 0 )
				return;
			Graphics g = drawParams.Graphics;
			Region oldClip = null;
			Rectangle invalid = drawParams.InvalidRect;
			if ( this.ClipChildren )
			{
				oldClip = g.Clip;
				invalid.Intersect( this.ClipRectChildren );
				g.SetClip( this.ClipRectChildren, CombineMode.Intersect );
			}
			try
			{
				UIElement[] children = new UIElement[this.childElementsCollection.Count];
				for ( int i = 0; i < children.Length; i++ )
					children[i] = this.childElementsCollection[i];
				foreach ( UIElement child in children )
					child.DrawElement( g, invalid, drawParams.AlphaBlendEnabled );
			}
			finally
			{
				if ( oldClip != null )
				{
					g.Clip = oldClip;
					oldClip.Dispose();
				}
			}
		}

		protected virtual void DrawFocus( ref UIElementDrawParams drawParams )
		{
			ControlPaint.DrawFocusRectangle( drawParams.Graphics, this.RectInsideBorders );
		}

		protected virtual void OnAfterDraw( ref UIElementDrawParams drawParams )
		{
		}

		// Paints the element: back colour, image background, borders, foreground, children, focus.
		internal void DrawElement( Graphics graphics, Rectangle invalidRect, bool alphaBlendEnabled )
		{
			this.VerifyChildElements();
			Rectangle rect = this.Rect;
			if ( rect.Width <= 0 || rect.Height <= 0 || !rect.IntersectsWith( invalidRect ) )
				return;
			UIElementDrawParams drawParams = new UIElementDrawParams();
			drawParams.Graphics = graphics;
			drawParams.InvalidRect = Rectangle.Intersect( rect, invalidRect );
			drawParams.Element = this;
			drawParams.AlphaBlendEnabled = alphaBlendEnabled;
			AppearancePropFlags requested = AppearancePropFlags.AllRender;
			this.InitAppearance( ref drawParams.AppearanceData, ref requested );
			Region oldClip = null;
			if ( this.ClipSelf )
			{
				oldClip = graphics.Clip;
				graphics.SetClip( rect, CombineMode.Intersect );
			}
			this.isDrawing = true;
			try
			{
				if ( !this.DrawTheme( ref drawParams ) )
				{
					this.DrawBackColor( ref drawParams );
					this.DrawImageBackground( ref drawParams );
					this.DrawBorders( ref drawParams );
				}
				this.DrawForeground( ref drawParams );
				this.DrawChildElements( ref drawParams );
				if ( this.DrawsFocusRect )
					this.DrawFocus( ref drawParams );
				this.OnAfterDraw( ref drawParams );
			}
			finally
			{
				this.isDrawing = false;
				if ( oldClip != null )
				{
					graphics.Clip = oldClip;
					oldClip.Dispose();
				}
			}
		}

		#endregion

		#region Mouse

		protected virtual bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			return false;
		}

		protected virtual bool OnMouseUp( MouseEventArgs e )
		{
			return false;
		}

		protected virtual void OnMouseMove( MouseEventArgs e )
		{
		}

		protected virtual void OnMouseEnter()
		{
		}

		protected virtual void OnMouseLeave()
		{
		}

		protected virtual void OnMouseHover()
		{
		}

		protected virtual void OnClick()
		{
		}

		protected virtual void OnDoubleClick( bool adjustableArea )
		{
		}

		protected virtual void OnCaptureAborted()
		{
		}

		// Entry points the control element routes mouse messages through.
		internal bool RouteMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			return this.OnMouseDown( e, adjustableArea, ref captureMouseForElement );
		}

		internal bool RouteMouseUp( MouseEventArgs e ) { return this.OnMouseUp( e ); }

		internal void RouteMouseMove( MouseEventArgs e ) { this.OnMouseMove( e ); }

		internal void RouteMouseEnter() { this.OnMouseEnter(); }

		internal void RouteMouseLeave() { this.OnMouseLeave(); }

		internal void RouteMouseHover()
		{
			if ( this.WantsMouseHoverNotification )
				this.OnMouseHover();
		}

		internal void RouteClick() { this.OnClick(); }

		internal void RouteDoubleClick( bool adjustableArea ) { this.OnDoubleClick( adjustableArea ); }

		internal void RouteCaptureAborted() { this.OnCaptureAborted(); }

		#endregion

		public void Dispose()
		{
			if ( this.disposed )
				return;
			this.disposed = true;
			this.OnDispose();
		}

		protected virtual void OnDispose()
		{
			if ( this.childElementsCollection != null )
			{
				foreach ( UIElement child in this.childElementsCollection )
					child.Dispose();
				this.childElementsCollection.Clear();
			}
			this.parentElement = null;
		}
	}
}
