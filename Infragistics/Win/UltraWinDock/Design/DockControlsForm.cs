/*
 * Shows a modal dialog that gathers the controls passed in into a new dock area. The constructor
 * fills the list and sets whether OK is enabled. The Load handler fills the two combo boxes with
 * every value of their enum. The user can reorder and rename the list entries and pick an edge and
 * a child pane style. On OK, a DockAreaPane is built with one DockableControlPane per list entry,
 * in list order, and added to the manager's DockAreas.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock.Design
{
	#region DockControlsForm	

	/// <summary>
	/// Dialog that creates a new dock area holding the selected controls.
	/// </summary>
	public class DockControlsForm : System.Windows.Forms.Form
	{
		#region Private Vars

		/// <summary>
		/// Holds boxed DockedLocation values; its DropDownList style means SelectedItem is always
		/// one of those values once the combo is filled.
		/// </summary>
		private System.Windows.Forms.ComboBox comboDockedLocation;											
		private System.Windows.Forms.Button buttonOk;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Label labelDockedLocation;
		private System.Windows.Forms.Label labelSelectedControls;
		private System.Windows.Forms.ListView listViewControls;
		private System.Windows.Forms.Label labelGroupType;
		private System.Windows.Forms.ComboBox comboChildPaneStyle;
		/// <summary>
		/// Up/down buttons are NonSelectableButton, so clicking them does not move focus out of the
		/// list view.
		/// </summary>
		private DockControlsForm.NonSelectableButton buttonDown;
		private DockControlsForm.NonSelectableButton buttonUp;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Target manager; when it is null the OK button stays disabled, because the OK handler
		/// adds the new area to its DockAreas.
		/// </summary>
		private Infragistics.Win.UltraWinDock.UltraDockManager docManager = null;

		#endregion //Private Vars

		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="manager"></param>
		/// <param name="controls"></param>
		public DockControlsForm(UltraDockManager manager, ICollection controls)
		{
			// InitializeComponent must come first because FillControlsList uses the list view and
			// buttons it creates. SR runs last so the localized strings replace the designer's
			// literal texts.
			InitializeComponent();
			this.docManager = manager;
			this.FillControlsList(controls);
			SR();
		}
		#endregion //Constructors

		#region Base Class Overrides

		#region NonSelectableButton

		/// <summary>
		/// Turns off the Selectable control style, so this button cannot take focus.
		/// </summary>
		internal class NonSelectableButton : System.Windows.Forms.Button
		{
			public NonSelectableButton()
			{
				base.SetStyle( System.Windows.Forms.ControlStyles.Selectable, false );
			}
		}

		#endregion // NonSelectableButton

		/// <summary>
		/// Overridden. Called when the form is being disposed.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose( disposing );
		}

		#endregion //Base Class Overrides

		#region InitializeComponent

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(DockControlsForm));
			this.listViewControls = new System.Windows.Forms.ListView();
			this.comboDockedLocation = new System.Windows.Forms.ComboBox();
			this.buttonOk = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.labelDockedLocation = new System.Windows.Forms.Label();
			this.labelSelectedControls = new System.Windows.Forms.Label();
			this.buttonUp = new NonSelectableButton();
			this.buttonDown = new NonSelectableButton();
			this.labelGroupType = new System.Windows.Forms.Label();
			this.comboChildPaneStyle = new System.Windows.Forms.ComboBox();
			this.SuspendLayout();
			// 
			// listViewControls
			// 
			this.listViewControls.Anchor = ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom ) | System.Windows.Forms.AnchorStyles.Left ) | System.Windows.Forms.AnchorStyles.Right;
			this.listViewControls.LabelEdit = true;
			this.listViewControls.Location = new System.Drawing.Point(8, 24);
			this.listViewControls.MultiSelect = false;
			this.listViewControls.Name = "listViewControls";
			this.listViewControls.Size = new System.Drawing.Size(274, 88);
			this.listViewControls.TabIndex = 1;
			this.listViewControls.View = System.Windows.Forms.View.List;
			this.listViewControls.SelectedIndexChanged += new System.EventHandler(this.okListViewControls_SelectedIndexChanged);
			// 
			// comboDockedLocation
			// 
			this.comboDockedLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboDockedLocation.Location = new System.Drawing.Point(112, 120);
			this.comboDockedLocation.Name = "comboDockedLocation";
			this.comboDockedLocation.Size = new System.Drawing.Size(200, 21);
			this.comboDockedLocation.TabIndex = 5;
			// 
			// buttonOk
			// 
			this.buttonOk.Anchor = ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right );
			this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOk.Enabled = false;
			this.buttonOk.Location = new System.Drawing.Point(160, 176);
			this.buttonOk.Name = "buttonOk";
			this.buttonOk.Size = new System.Drawing.Size(72, 24);
			this.buttonOk.TabIndex = 8;
			this.buttonOk.Text = "&OK";
			this.buttonOk.Click += new System.EventHandler(this.okButton_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.Anchor = ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right );
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(240, 176);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(72, 24);
			this.buttonCancel.TabIndex = 9;
			this.buttonCancel.Text = "&Cancel";
			// 
			// labelDockedLocation
			// 
			this.labelDockedLocation.AutoSize = true;
			this.labelDockedLocation.Location = new System.Drawing.Point(8, 122);
			this.labelDockedLocation.Name = "labelDockedLocation";
			this.labelDockedLocation.Size = new System.Drawing.Size(103, 13);
			this.labelDockedLocation.TabIndex = 4;
			this.labelDockedLocation.Text = "DockArea Location:";
			// 
			// labelSelectedControls
			// 
			this.labelSelectedControls.AutoSize = true;
			this.labelSelectedControls.Location = new System.Drawing.Point(8, 8);
			this.labelSelectedControls.Name = "labelSelectedControls";
			this.labelSelectedControls.Size = new System.Drawing.Size(97, 13);
			this.labelSelectedControls.TabIndex = 0;
			this.labelSelectedControls.Text = "Selected Controls:";
			// 
			// buttonUp
			// 
			this.buttonUp.Anchor = ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right );
			this.buttonUp.Image = ( (System.Drawing.Bitmap)( resources.GetObject("buttonUp.Image") ) );
			this.buttonUp.Location = new System.Drawing.Point(288, 40);
			this.buttonUp.Name = "buttonUp";
			this.buttonUp.Size = new System.Drawing.Size(24, 24);
			this.buttonUp.TabIndex = 2;
			this.buttonUp.Click += new System.EventHandler(this.okButtonUp_Click);
			// 
			// buttonDown
			// 
			this.buttonDown.Anchor = ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right );
			this.buttonDown.Image = ( (System.Drawing.Bitmap)( resources.GetObject("buttonDown.Image") ) );
			this.buttonDown.Location = new System.Drawing.Point(288, 72);
			this.buttonDown.Name = "buttonDown";
			this.buttonDown.Size = new System.Drawing.Size(24, 24);
			this.buttonDown.TabIndex = 3;
			this.buttonDown.Click += new System.EventHandler(this.okButtonDown_Click);
			// 
			// labelGroupType
			// 
			this.labelGroupType.AutoSize = true;
			this.labelGroupType.Location = new System.Drawing.Point(8, 148);
			this.labelGroupType.Name = "labelGroupType";
			this.labelGroupType.Size = new System.Drawing.Size(91, 13);
			this.labelGroupType.TabIndex = 6;
			this.labelGroupType.Text = "Child Pane Style:";
			// 
			// comboChildPaneStyle
			// 
			this.comboChildPaneStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboChildPaneStyle.Location = new System.Drawing.Point(112, 144);
			this.comboChildPaneStyle.Name = "comboChildPaneStyle";
			this.comboChildPaneStyle.Size = new System.Drawing.Size(200, 21);
			this.comboChildPaneStyle.TabIndex = 7;
			// 
			// DockControlsForm
			// 
			this.AcceptButton = this.buttonOk;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(322, 206);
			this.Controls.Add ( this.comboChildPaneStyle );
			this.Controls.Add ( this.labelGroupType );
			this.Controls.Add ( this.labelSelectedControls );
			this.Controls.Add ( this.labelDockedLocation );
			this.Controls.Add ( this.buttonDown );
			this.Controls.Add ( this.buttonUp );
			this.Controls.Add ( this.buttonCancel );
			this.Controls.Add ( this.buttonOk );
			this.Controls.Add ( this.comboDockedLocation );
			this.Controls.Add ( this.listViewControls );
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "DockControlsForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "New DockArea";
			this.Load += new EventHandler( this.DockControlsForm_Load );
			this.ResumeLayout(false);

		}
		#endregion

		#region Events

		#region Private events
		private void DockControlsForm_Load( object sender, EventArgs e )
		{
			// Defaults to DockedLeft and VerticalSplit; FillCombo selects the entry equal to the
			// value passed in.
			FillCombo(this.comboDockedLocation, (System.Enum)DockedLocation.DockedLeft);
			FillCombo(this.comboChildPaneStyle, (System.Enum)ChildPaneStyle.VerticalSplit);

			// Setting Sorted to true reorders the items alphabetically by their displayed text,
			// then the previously selected item is selected again.
			DescendSortCombo(this.comboChildPaneStyle);
			DescendSortCombo(this.comboDockedLocation);

		}
		#endregion

		#region Control events

		/// <summary>
		/// okButton_Click
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void okButton_Click(object sender, System.EventArgs e)
		{
			// The cast assumes a selection; the combos are filled on Load before the user can
			// press OK.
			DockedLocation location = (DockedLocation) this.comboDockedLocation.SelectedItem;
			DockAreaPane pane = new DockAreaPane(location);
			pane.ChildPaneStyle = (ChildPaneStyle)this.comboChildPaneStyle.SelectedItem;
			// Items are taken in their current list order, so the up/down reordering decides the
			// pane order. item.Text is used rather than the control name because LabelEdit lets
			// the user rename entries.
			foreach (ListViewItem item in this.listViewControls.Items)
			{
				// Tag holds the Control that FillControlsList stored for this entry.
				DockableControlPane newPane = new DockableControlPane(null, item.Text, item.Tag as System.Windows.Forms.Control);
				pane.Panes.Add( newPane );
			}
			docManager.DockAreas.Add( pane );
		}

		private void okListViewControls_SelectedIndexChanged(object sender, EventArgs e)
		{
			UpdateListViewButtons();
		}

		private void okButtonUp_Click( object sender, EventArgs e )
		{
			MoveListViewItem( this.listViewControls, true );
		}

		private void okButtonDown_Click( object sender, EventArgs e )
		{
			MoveListViewItem( this.listViewControls, false );
		}

		#endregion Control events

		#endregion Events 
		
		#region Methods

		#region Private Methods

		private void MoveListViewItem( ListView listView, bool moveUp )
		{
			if ( null == listView || listView.SelectedItems.Count == 0 )
				return;

			// MultiSelect is off, so only the first selected item matters.
			int newIndex = listView.SelectedIndices[0];
			ListViewItem item = listView.SelectedItems[0];

			if ( moveUp )
				newIndex--;
			else
				newIndex++;

			// Clamps the new index to the list. For example, moving the first item up gives -1,
			// which clamps to 0. In a 3-item list, moving the last item down gives 3, which clamps
			// to 2, so the item is reinserted where it was.
			newIndex = Math.Max( 0, Math.Min( newIndex, listView.Items.Count - 1 ) );

			// Remove then Insert. Moving index 1 of 3 down gives index 2. After the removal only 2
			// items remain, so the insert at 2 appends the item at the end.
			listView.Items.Remove( item );
			listView.Items.Insert( newIndex, item );
		}

		private void UpdateListViewButtons()
		{
			// With nothing selected both move buttons are disabled.
			if ( listViewControls.SelectedIndices.Count == 0 )
			{
				this.buttonUp.Enabled = this.buttonDown.Enabled = false;
				return;
			}

			int index = this.listViewControls.SelectedIndices[0];
			
			// Up is enabled for any item but the first; down for any item but the last.
			this.buttonUp.Enabled = index > 0;
			this.buttonDown.Enabled = index < this.listViewControls.Items.Count - 1;
		}

		private void DescendSortCombo(ComboBox combo)
		{
			object selectedItem = combo.SelectedItem;
			combo.Sorted = true;														
			combo.SelectedItem = selectedItem;
		}

		/// <summary>
		/// FillCombo
		/// </summary>
		/// <param name="combo"></param>
		/// <param name="val"></param>
		private void FillCombo(ComboBox combo, System.Enum val)
		{
			if (combo == null) return;
			Type enumType = val.GetType();
			combo.Items.Clear();

			string[] names = System.Enum.GetNames(enumType);
			foreach (string name in names)
			{
				// Each enum name is parsed back to its boxed value, so the combo holds enum values
				// rather than strings, and SelectedItem can be cast straight to the enum.
				object newValue = System.Enum.Parse(enumType, name);
				int index = combo.Items.Add(newValue);
				if ( val.Equals(newValue)) combo.SelectedIndex = index;
			}
		}

		/// <summary>
		/// FillControlsList
		/// </summary>
		/// <param name="controls"></param>
		private void FillControlsList(ICollection controls)
		{
			if (controls != null)
			{
				foreach (object item in controls)
				{
					System.Windows.Forms.Control control = item as System.Windows.Forms.Control;
					// Skips non-Control items and the dock framework's own DockControlBase
					// controls. The list holds only ordinary controls, keyed by their Name.
					if ( control != null && !(control is DockControlBase))
					{
						ListViewItem listItem = new ListViewItem(control.Name);
						listItem.Tag = control;
						this.listViewControls.Items.Add(listItem);
					}
				}
			}

			UpdateListViewButtons();

			// OK needs at least one listed control and a manager; an empty or null collection
			// leaves it disabled.
			this.buttonOk.Enabled = (this.listViewControls.Items.Count > 0 && this.docManager != null);
		}
		
		#endregion Private Methods

		#region Localization

		/// <summary>
		/// Localization
		/// </summary>
		private void SR()
		{
			this.buttonCancel.Text = Shared.ResourceStrings.GetString("DockControlsDlgCancel");
			this.buttonOk.Text = Shared.ResourceStrings.GetString("DockControlsDlgOK");
			this.labelDockedLocation.Text = Shared.ResourceStrings.GetString("DockControlsDlgDockedLocation");
			this.labelSelectedControls.Text = Shared.ResourceStrings.GetString("DockControlsDlgSelectedControls");
			this.labelGroupType.Text = Shared.ResourceStrings.GetString("DockControlsDlgGroupType");
			this.Text = Shared.ResourceStrings.GetString("DockControlsDlgTitle");
		}
		#endregion Localization

		#endregion Methods 
	}
	#endregion //DockControlsForm	
}
