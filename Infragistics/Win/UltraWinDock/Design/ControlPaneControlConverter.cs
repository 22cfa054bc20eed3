/*
 * Filters the choices that a property grid offers for a docked pane's control. Values this
 * converter rejects are left out of the reference list, and the empty choice is removed from the
 * standard values.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.UltraWinDock;

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Class that handles converting a string value to a control that can be docked
	/// </summary>
	public class ControlPaneControlConverter : ReferenceConverter
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public ControlPaneControlConverter( Type type)
			: base( type )
		{
		}
		
		/// <summary>
		/// Returns whether this value instance is valid for the type of converter provided.
		/// The type descriptor contains information about the component in which the converter 
		/// exists as well as a generic place to "store" type information related to the specific 
		/// transaction.
		/// </summary>
		protected override bool IsValueAllowed( ITypeDescriptorContext context, object value )
		{
			// A candidate must be a non-null control that is not a form, a docking area or a dock
			// control, and the grid must supply a context.
			if ( null == value )
				return false;


			// Ensure that the value is a control.
			// 
			Control ctl = value as Control;

			if ( null == ctl )
				return false;
			
			// Ensure that the control is not a form or one of the docking controls.
			// 
			if ( value is IDockingArea ||
				 value is DockControlBase ||
				 value is Form )
			{
				return false;
			}

			if ( null == context )
				return false;

			// The instance being edited is taken as the pane; the control it already holds is
			// always accepted, even though it is in the manager's list.
			DockableControlPane pane = context.Instance as DockableControlPane;

			if ( null == pane )
				return false;

			// Make it valid if the control is the current control set
			// 
			if ( pane.Control == value )
				return true;

			// If the pane doesn't have a master, then don't allow.
			// 
			if ( null == pane.Manager )
				return false;

			// Check if the control is already in the list
			if ( pane.Manager.ControlPanes.Contains( ctl ) )
				return false;
			
			// Doesn't appear to be a valid to assign as one of our controls
			// 
			if ( ctl.Dock == DockStyle.Fill )
				return false;

			// Any other control passes only when it is not already owned by a pane of the same
			// manager and is not fill-docked.
			return true;
		}

		/// <summary>
		/// Returns a TypeConverter.StandardValuesCollection of standard values valid for the given context.
		/// </summary>
		public override TypeConverter.StandardValuesCollection GetStandardValues(
			ITypeDescriptorContext context)
		{
			TypeConverter.StandardValuesCollection list =
				base.GetStandardValues(context);

			// ReferenceConverter's standard values include a null entry meaning no value; the
			// array is sized one smaller so that entry is dropped and only controls are listed.
			object[] filteredList = new object[ list.Count - 1 ];

			int count = 0;
			foreach ( object item in list )
			{
				if ( null != item )
				{
					filteredList[ count ] = item;
					count++;
				}
			}

			return new TypeConverter.StandardValuesCollection( filteredList );
		}
	}
}
