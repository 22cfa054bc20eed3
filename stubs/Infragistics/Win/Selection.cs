// Stands in for the suite's selection framework: a control (the selection manager) selects and
// activates its items; a strategy decides what a click, a drag or a navigation key selects.
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
	// The Select/Activate methods return true when the change was cancelled.
	public interface ISelectionManager
	{
		bool ActivateItem( ISelectableItem item );
		void ClearInitialSelection();
		void DoDragScrollHorizontal( int scrollValue );
		void DoDragScrollVertical( int scrollValue );
		bool DoesDragNeedScrollHorizontal( Point mousePos, ref int scrollValue );
		bool DoesDragNeedScrollVertical( Point mousePos, ref int scrollValue );
		void EnterSnakingMode( ISelectableItem item );
		Control GetControl();
		ISelectableItem GetPivotItem( ISelectableItem item );
		ISelectionStrategy GetSelectionStrategy( ISelectableItem item );
		bool IsItemSelectableWithCurrentSelection( ISelectableItem item );
		bool IsMaxSelectedItemsExceeded( ISelectableItem item );
		ISelectableItem ItemNearestPoint( Point point, ISelectableItem lastItem );
		void OnDragEnd( bool cancelled );
		void OnDragMove( ref MouseMessageInfo msgInfo );
		bool OnDragStart( ISelectableItem item, Point itemPoint );
		void OnMouseUp( ref MouseMessageInfo msgInfo );
		bool SelectItem( ISelectableItem item, bool clearExistingSelection );
		bool SelectRange( ISelectableItem item, bool clearExistingSelection );
		void SetInitialSelection( ISelectableItem item );
		void SetPivotItem( ISelectableItem item, bool isRangeSelect );
		void TranslateItem( ref ISelectableItem item );
		bool UnselectItem( ISelectableItem item, bool clearExistingSelection );
		bool UnselectRange( ISelectableItem item, bool clearExistingSelection );
	}

	public interface ISelectionStrategy
	{
		bool IsSingleSelect { get; }
		bool ProcessKeyBoardItem( ISelectableItem item, bool shift, bool control );
		bool ProcessKeyBoardItem( ISelectableItem item, bool shift, bool control, bool forceToggle );
		bool OnMouseDown( ISelectableItem item, ref MouseMessageInfo msgInfo );
		bool OnDragStart( ISelectableItem item, ref MouseMessageInfo msgInfo );
		void OnMouseMove( ISelectableItem item, ref MouseMessageInfo msgInfo );
		void OnMouseUp( ISelectableItem item, ref MouseMessageInfo msgInfo, bool dragged );
	}

	public interface ISelectionStrategyFilter
	{
		ISelectionStrategy GetSelectionStrategy( ISelectableItem item );
	}

	// Single selection: the item clicked or navigated to becomes active and the only one selected.
	public abstract partial class SelectionStrategyBase : ISelectionStrategy
	{
		private ISelectionManager manager;

		protected SelectionStrategyBase( ISelectionManager manager )
		{
			this.manager = manager;
		}

		public ISelectionManager Manager { get { return this.manager; } }

		public virtual bool IsSingleSelect { get { return true; } }

		// An auto-drag strategy starts a drag when the mouse moves with the button down.
		protected virtual bool AutoDrag { get { return false; } }

		protected virtual bool CanSelect { get { return true; } }

		public bool ProcessKeyBoardItem( ISelectableItem item, bool shift, bool control )
		{
			return this.ProcessKeyBoardItem( item, shift, control, false );
		}

		// Returns true when the selection change was cancelled.
		public virtual bool ProcessKeyBoardItem( ISelectableItem item, bool shift, bool control, bool forceToggle )
		{
			if ( item == null || this.manager.ActivateItem( item ) )
				return true;
			if ( !this.CanSelect )
				return false;
			this.manager.SetPivotItem( item, false );
			return this.manager.SelectItem( item, true );
		}

		public virtual bool OnMouseDown( ISelectableItem item, ref MouseMessageInfo msgInfo )
		{
			if ( this.manager.ActivateItem( item ) )
				return false;
			if ( this.CanSelect && ( msgInfo.Buttons == MouseButtons.Left || !item.IsSelected ) )
			{
				this.manager.SetPivotItem( item, false );
				this.manager.SelectItem( item, true );
			}
			return msgInfo.Buttons == MouseButtons.Left;
		}

		public virtual bool OnDragStart( ISelectableItem item, ref MouseMessageInfo msgInfo )
		{
			if ( !this.AutoDrag )
				return !this.IsSingleSelect;
			this.manager.OnDragStart( item, new Point( msgInfo.X, msgInfo.Y ) );
			return true;
		}

		public virtual void OnMouseMove( ISelectableItem item, ref MouseMessageInfo msgInfo )
		{
			if ( this.AutoDrag )
			{
				this.manager.OnDragMove( ref msgInfo );
				int scroll = 0;
				if ( this.manager.DoesDragNeedScrollVertical( new Point( msgInfo.X, msgInfo.Y ), ref scroll ) )
					this.manager.DoDragScrollVertical( scroll );
			}
			else if ( item != null && !this.IsSingleSelect )
				this.manager.SelectRange( item, true );
		}

		public virtual void OnMouseUp( ISelectableItem item, ref MouseMessageInfo msgInfo, bool dragged )
		{
			if ( dragged && this.AutoDrag )
				this.manager.OnDragEnd( false );
			this.manager.OnMouseUp( ref msgInfo );
		}
	}

	public partial class SelectionStrategySingle : SelectionStrategyBase
	{
		public SelectionStrategySingle( ISelectionManager manager ) : base( manager )
		{
		}
	}

	public partial class SelectionStrategySingleAutoDrag : SelectionStrategySingle
	{
		public SelectionStrategySingleAutoDrag( ISelectionManager manager ) : base( manager )
		{
		}

		protected override bool AutoDrag { get { return true; } }
	}

	// Activates items but selects none.
	public partial class SelectionStrategyNone : SelectionStrategyBase
	{
		public SelectionStrategyNone( ISelectionManager manager ) : base( manager )
		{
		}

		protected override bool CanSelect { get { return false; } }
	}

	// Control toggles an item, Shift selects the range from the pivot item.
	public partial class SelectionStrategyExtended : SelectionStrategyBase
	{
		public SelectionStrategyExtended( ISelectionManager manager ) : base( manager )
		{
		}

		public override bool IsSingleSelect { get { return false; } }

		public override bool ProcessKeyBoardItem( ISelectableItem item, bool shift, bool control, bool forceToggle )
		{
			if ( item == null || this.Manager.ActivateItem( item ) )
				return true;
			if ( shift )
			{
				this.Manager.SetPivotItem( item, true );
				return this.Manager.SelectRange( item, !control );
			}
			if ( control && !forceToggle )
				return false;
			this.Manager.SetPivotItem( item, false );
			if ( forceToggle && item.IsSelected )
				return this.Manager.UnselectItem( item, false );
			return this.Manager.SelectItem( item, !forceToggle );
		}

		public override bool OnMouseDown( ISelectableItem item, ref MouseMessageInfo msgInfo )
		{
			Keys modifiers = Control.ModifierKeys;
			if ( ( modifiers & ( Keys.Shift | Keys.Control ) ) == 0 )
				return base.OnMouseDown( item, ref msgInfo );
			this.ProcessKeyBoardItem( item, ( modifiers & Keys.Shift ) != 0, ( modifiers & Keys.Control ) != 0, ( modifiers & Keys.Shift ) == 0 );
			return false;
		}
	}

	public partial class SelectionStrategyExtendedAutoDrag : SelectionStrategyExtended
	{
		public SelectionStrategyExtendedAutoDrag( ISelectionManager manager ) : base( manager )
		{
		}

		protected override bool AutoDrag { get { return true; } }
	}
}
