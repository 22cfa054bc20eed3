// Stands in for the suite's option set control: one radio button for each item of its value list,
// laid out down columns from ItemOrigin; Value is the data value of the checked item.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinEditors
{
	[ToolboxItem( true ), DefaultEvent( "ValueChanged" )]
	public class UltraOptionSet : Panel
	{
		private ValueList valueList = new ValueList();
		private AppearanceHolder appearance;
		private AppearanceHolder itemAppearance;
		private UIElementBorderStyle borderStyle = UIElementBorderStyle.Default;
		private Point itemOrigin = Point.Empty;
		private int itemSpacingHorizontal;
		private int itemSpacingVertical;
		private int checkedIndex = -1;
		private bool filling;

		public event EventHandler ValueChanged;

		public UltraOptionSet()
		{
			this.appearance = EditorAppearance.CreateHolder( this.ApplyAppearance );
			this.itemAppearance = EditorAppearance.CreateHolder( this.FillItems );
			this.valueList.SubObjectPropChanged += delegate( PropChangeInfo p ) { this.FillItems(); };
		}

		public ValueList ValueList { get { return this.valueList; } }

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public ValueListItemsCollection Items { get { return this.valueList.ValueListItems; } }

		// The data value of the checked item; setting it checks the item with that value.
		[Bindable( true ), Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public object Value
		{
			get { return this.checkedIndex >= 0 ? this.Items[this.checkedIndex].DataValue : null; }
			set
			{
				int index = -1;
				for ( int i = 0; i < this.Items.Count && index < 0; i++ )
				{
					if ( object.Equals( this.Items[i].DataValue, value ) )
						index = i;
				}
				this.SetCheckedIndex( index );
			}
		}

		private void SetCheckedIndex( int index )
		{
			if ( index == this.checkedIndex )
				return;
			this.checkedIndex = index;
			this.filling = true;
			for ( int i = 0; i < this.Controls.Count; i++ )
				( (RadioButton)this.Controls[i] ).Checked = i == index;
			this.filling = false;
			this.OnValueChanged( EventArgs.Empty );
		}

		protected virtual void OnValueChanged( EventArgs e )
		{
			if ( this.ValueChanged != null )
				this.ValueChanged( this, e );
		}

		// One radio button for each item, in the item appearance's colours.
		private void FillItems()
		{
			if ( this.checkedIndex >= this.Items.Count )
				this.checkedIndex = -1;
			this.filling = true;
			while ( this.Controls.Count > 0 )
				this.Controls[0].Dispose();
			// Only the back and fore colours of the item appearance reach the buttons here; the
			// appearance's font and image are not applied, unlike in the suite's control.
			AppearanceData data = this.itemAppearance.HasAppearance ? this.itemAppearance.Appearance.Data : new AppearanceData();
			for ( int i = 0; i < this.Items.Count; i++ )
			{
				RadioButton button = new RadioButton();
				button.AutoSize = true;
				button.Text = this.Items[i].DisplayText;
				button.Checked = i == this.checkedIndex;
				button.TabStop = i == 0;
				if ( data.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
					button.BackColor = data.BackColor;
				if ( data.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
					button.ForeColor = data.ForeColor;
				button.CheckedChanged += new EventHandler( this.OnButtonCheckedChanged );
				this.Controls.Add( button );
			}
			this.filling = false;
			this.PerformLayout();
		}

		private void OnButtonCheckedChanged( object sender, EventArgs e )
		{
			RadioButton button = (RadioButton)sender;
			if ( !this.filling && button.Checked )
				this.SetCheckedIndex( this.Controls.IndexOf( button ) );
		}

		// Items run down from the origin and start a new column when the next would not fit.
		protected override void OnLayout( LayoutEventArgs levent )
		{
			int x = this.itemOrigin.X, y = this.itemOrigin.Y, columnWidth = 0;
			foreach ( Control button in this.Controls )
			{
				Size size = button.GetPreferredSize( Size.Empty );
				if ( y > this.itemOrigin.Y && y + size.Height > this.ClientSize.Height )
				{
					x += columnWidth + this.itemSpacingHorizontal;
					y = this.itemOrigin.Y;
					columnWidth = 0;
				}
				button.SetBounds( x, y, size.Width, size.Height );
				y += size.Height + this.itemSpacingVertical;
				columnWidth = Math.Max( columnWidth, size.Width );
			}
		}

		public Point ItemOrigin { get { return this.itemOrigin; } set { this.itemOrigin = value; this.PerformLayout(); } }

		public int ItemSpacingHorizontal { get { return this.itemSpacingHorizontal; } set { this.itemSpacingHorizontal = value; this.PerformLayout(); } }

		public int ItemSpacingVertical { get { return this.itemSpacingVertical; } set { this.itemSpacingVertical = value; this.PerformLayout(); } }

		public AppearanceBase Appearance
		{
			get { return this.appearance.Appearance; }
			set
			{
				this.appearance.Appearance = value;
				this.ApplyAppearance();
			}
		}

		public AppearanceBase ItemAppearance
		{
			get { return this.itemAppearance.Appearance; }
			set
			{
				this.itemAppearance.Appearance = value;
				this.FillItems();
			}
		}

		// Colours the appearance sets; the control's own BackColor stays otherwise.
		private void ApplyAppearance()
		{
			// Font and image settings of the appearance are not applied in this stub, unlike in
			// the suite's control, which draws them.
			AppearanceData data = this.appearance.HasAppearance ? this.appearance.Appearance.Data : new AppearanceData();
			if ( data.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
				this.BackColor = data.BackColor;
			if ( data.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
				this.ForeColor = data.ForeColor;
		}

		public new UIElementBorderStyle BorderStyle
		{
			get { return this.borderStyle; }
			set
			{
				this.borderStyle = value;
				// Every UIElementBorderStyle is narrowed here to one of the three Windows Forms
				// border styles, while the suite's control draws each of its styles itself.
				base.BorderStyle = EditorAppearance.ToBorderStyle( value );
			}
		}
	}
}
