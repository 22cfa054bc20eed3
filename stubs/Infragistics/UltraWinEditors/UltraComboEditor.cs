// Stands in for the suite's combo editor control: a Windows Forms combo box whose items are value
// list items; Value is the data value of the chosen item.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinEditors
{
	[ToolboxItem( true )]
	public class UltraComboEditor : ComboBox
	{
		private ValueListItemsCollection items = new ValueListItemsCollection();
		private AppearanceHolder appearance;
		private AppearanceHolder itemAppearance;
		private UIElementBorderStyle borderStyle = UIElementBorderStyle.Default;
		private DropDownStyle dropDownStyle = Infragistics.Win.DropDownStyle.Default;
		private string nullText = string.Empty;
		private bool supportThemes = true;

		public UltraComboEditor()
		{
			this.appearance = EditorAppearance.CreateHolder( this.ApplyAppearance );
			this.itemAppearance = EditorAppearance.CreateHolder( this.Invalidate );
			this.items.SubObjectPropChanged += delegate( PropChangeInfo p ) { this.FillList(); };
			this.DrawMode = DrawMode.OwnerDrawFixed;
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public new ValueListItemsCollection Items { get { return this.items; } }

		// The base list shows the value list items; the selection survives a refill.
		private void FillList()
		{
			object selected = this.SelectedItem;
			this.BeginUpdate();
			base.Items.Clear();
			foreach ( ValueListItem item in this.items )
				base.Items.Add( item );
			this.EndUpdate();
			if ( selected != null && base.Items.Contains( selected ) )
				this.SelectedItem = selected;
		}

		// The chosen item's data value; an editable box gives its text when no item is chosen.
		[Bindable( true ), Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public object Value
		{
			get
			{
				ValueListItem item = this.SelectedItem as ValueListItem;
				if ( item != null )
					return item.DataValue;
				return this.dropDownStyle == Infragistics.Win.DropDownStyle.DropDownList ? null : this.Text;
			}
			set
			{
				for ( int i = 0; i < this.items.Count; i++ )
				{
					if ( object.Equals( this.items[i].DataValue, value ) )
					{
						this.SelectedIndex = i;
						return;
					}
				}
				this.SelectedIndex = -1;
				if ( value == null || value is DBNull )
					this.Text = this.nullText;
				else if ( this.dropDownStyle != Infragistics.Win.DropDownStyle.DropDownList )
					this.Text = value.ToString();
			}
		}

		public new DropDownStyle DropDownStyle
		{
			get { return this.dropDownStyle; }
			set
			{
				this.dropDownStyle = value;
				base.DropDownStyle = value == Infragistics.Win.DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
			}
		}

		// The text shown when the value is empty.
		public string NullText
		{
			get { return this.nullText; }
			set { this.nullText = value != null ? value : string.Empty; }
		}

		public AppearanceBase Appearance
		{
			get { return this.appearance.Appearance; }
			set
			{
				this.appearance.Appearance = value;
				this.ApplyAppearance();
			}
		}

		// The items are drawn in the item appearance's colours where it sets them.
		public AppearanceBase ItemAppearance
		{
			get { return this.itemAppearance.Appearance; }
			set
			{
				this.itemAppearance.Appearance = value;
				this.Invalidate();
			}
		}

		protected override void OnDrawItem( DrawItemEventArgs e )
		{
			// Only the back and fore colours of the item appearance reach the drawn items here;
			// other appearance settings, such as the font, are not drawn, unlike in the suite's
			// control.
			AppearanceData data = this.itemAppearance.HasAppearance ? this.itemAppearance.Appearance.Data : new AppearanceData();
			bool selected = ( e.State & DrawItemState.Selected ) != 0;
			Color back = selected ? SystemColors.Highlight : data.HasPropertyBeenSet( AppearancePropFlags.BackColor ) ? data.BackColor : this.BackColor;
			Color fore = selected ? SystemColors.HighlightText : data.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) ? data.ForeColor : this.ForeColor;
			using ( Brush brush = new SolidBrush( back ) )
				e.Graphics.FillRectangle( brush, e.Bounds );
			if ( e.Index >= 0 && e.Index < base.Items.Count )
				TextRenderer.DrawText( e.Graphics, base.Items[e.Index].ToString(), this.Font, e.Bounds, fore, TextFormatFlags.Left | TextFormatFlags.VerticalCenter );
		}

		private void ApplyAppearance()
		{
			EditorAppearance.Apply( this, this.appearance, SystemColors.Window );
		}

		public UIElementBorderStyle BorderStyle
		{
			get { return this.borderStyle; }
			set
			{
				this.borderStyle = value;
				// Only two looks can show here, the standard and the flat combo box, while the
				// suite's control draws each UIElementBorderStyle as a border of its own.
				this.FlatStyle = EditorAppearance.ToBorderStyle( value ) == System.Windows.Forms.BorderStyle.Fixed3D ? FlatStyle.Standard : FlatStyle.Flat;
			}
		}

		/// <summary>
		/// Only stored in this stub; the suite's control uses it to decide whether it draws with
		/// the operating system's themes.
		/// </summary>
		[DefaultValue( true )]
		public bool SupportThemes
		{
			get { return this.supportThemes; }
			set { this.supportThemes = value; }
		}
	}
}
