/*
 * Adds a designer property-grid tab for any control owned by a pane of the form's dock manager,
 * listing that pane's settings as if they belonged to the control. The dock manager is found by
 * scanning the designer host's container, and the selected control is mapped to its
 * DockableControlPane. Each pane property except Control is wrapped in a descriptor that reads,
 * writes, resets and serializes the pane instead of whatever component the grid passes in. The tab
 * icon is loaded once from an embedded bitmap and disposed with the tab.
 */
using System;
using System.Collections;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.IO;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Property page user control used in the WinForms designer to configure
	/// any DockableControlPane object add to the control collection.
	/// </summary>
	public class ControlPanePropertyTab : PropertyTab
	{
		private System.Drawing.Bitmap tabBitmap;
		private System.IServiceProvider serviceProvider = null;
		#region SubClass

		/// <summary>
		/// Descriptor class that contains a reference to the real component.
		/// </summary>
		class ForwardingPropertyDescriptor : PropertyDescriptor
		{
			/// <summary>
			/// The pane's own descriptor, to which every call is forwarded.
			/// </summary>
			private PropertyDescriptor baseDescriptor = null;
			/// <summary>
			/// The control selected in the grid; it is used only to report ComponentType.
			/// </summary>
			private object targetComponent = null;
			/// <summary>
			/// The pane whose properties are shown; all reads and writes go to it.
			/// </summary>
			private object propertyComponent = null;
		
			/// <summary>
			/// Initializes a new <see cref="ForwardingPropertyDescriptor"/>
			/// </summary>
			public ForwardingPropertyDescriptor( object propComponent, object component, 
				PropertyDescriptor baseDescriptor, Attribute[] attributes ) 
			: base( baseDescriptor.Name, attributes )
			{
				this.propertyComponent = propComponent;

				this.targetComponent = component;
				this.baseDescriptor = baseDescriptor;
			}

			/// <summary>
			/// Identifies whether we should reset the value for this property
			/// </summary>
			public override bool CanResetValue(object component)
			{
				// Every member ignores the component argument: the grid passes the selected
				// control, but the value lives on the pane held in propertyComponent.
				return this.baseDescriptor.CanResetValue( this.propertyComponent );
			}

			/// <summary>
			/// Identifies the type of the component this descriptor is targeted for
			/// </summary>
			public override Type ComponentType
			{
				// Reports the selected control's type, not the pane's, matching the component the
				// grid is showing.
				get { return this.targetComponent.GetType(); }
			}

			/// <summary>
			/// Returns the value for the specified component
			/// </summary>
			public override object GetValue(object component)
			{
				return this.baseDescriptor.GetValue( this.propertyComponent );
			}

			/// <summary>
			/// Returns if this instance is read-only or not
			/// </summary>
			public override bool IsReadOnly
			{
				get
				{
					return this.baseDescriptor.IsReadOnly;
				}
			}

			/// <summary>
			/// Returns the type of property that this instance represents
			/// </summary>
			public override Type PropertyType
			{
				get
				{
					return this.baseDescriptor.PropertyType;
				}
			}

			/// <summary>
			/// Resets the value for the specified component
			/// </summary>
			public override void ResetValue(object component)
			{
				this.baseDescriptor.ResetValue( this.propertyComponent );
			}

			/// <summary>
			/// Sets the value for the specified propert of the specified component
			/// </summary>
			public override void SetValue(object component, object value)
			{
				this.baseDescriptor.SetValue( this.propertyComponent, value );
			}

			/// <summary>
			/// Returns if this is a value that should be persisted by the host serializer
			/// </summary>
			public override bool ShouldSerializeValue(object component)
			{
				return this.baseDescriptor.ShouldSerializeValue( this.propertyComponent );
			}
		}

		#endregion

		#region constructor

		/// <summary>
		/// Standard constructor for the tab
		/// </summary>
		/// <param name="provider">services to use to load resources and get an arcefact of the host container</param>
		public ControlPanePropertyTab(IServiceProvider provider)
		{
			this.serviceProvider = provider;
			// The bitmap is loaded once here and released in Dispose.
			this.tabBitmap = GetTabBitmap();
		}
		#endregion // constructor

		#region private properties
	
		private Bitmap GetTabBitmap()
		{
			// The bitmap is an embedded resource whose name is scoped by UltraDockManager's
			// namespace.
			System.IO.Stream stream = typeof( UltraDockManager ).Module.Assembly.GetManifestResourceStream( 
				typeof( UltraDockManager ), @"UltraDockManager.bmp" );
        
			System.Drawing.Image img = System.Drawing.Image.FromStream(stream);

			return img as System.Drawing.Bitmap;
		}

		private IDesignerHost DesignerHost
		{
			get
			{
				// Null when the provider offers no designer host, which makes DockManager null and
				// turns the tab off.
				return this.serviceProvider.GetService( typeof( IDesignerHost ) ) as IDesignerHost;
			}
		}

		private UltraDockManager DockManager
		{
			get
			{
				IDesignerHost host = this.DesignerHost;

				if ( null == host )
					return null;

				if ( null == host.Container )
					return null;

				// The first UltraDockManager in the container is used; with several on one form,
				// controls that belong only to later managers get no tab.
				foreach ( object childComponent in host.Container.Components )
				{
					if ( childComponent is UltraDockManager )
					{
						return (UltraDockManager)childComponent;
					}
				}

				return null;
			}
		}
		#endregion //private properties

		#region Base Overrides
		#region CanExtend

		/// <summary>
		/// Identifies if this tab can extend the instance passed in
		/// </summary>
		public override bool CanExtend(object extendee)
		{
			// The tab extends a control only when the first dock manager in the designer container
			// maps it to a pane; anything else, including non-controls, gets no tab.
			Control ctrl = extendee as Control; 

			// Ensure that the component passed in this a control
			// 
			if ( null == ctrl )
				return false;

			// find the dock manager
			//
			UltraDockManager manager = this.DockManager;

			if ( null == manager )
				return false;

			// ensure that this control is a member of the collection.
			// 
			return manager.PaneFromControl( ctrl ) != null;
		}
		#endregion //CanExtend

		#region Dispose

		/// <summary>
		/// Disposes of the resources being used by this instance
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Only the managed dispose path releases the bitmap; setting the field to null makes a
			// repeated Dispose skip it.
			if (disposing && tabBitmap != null)
			{
				tabBitmap.Dispose();
				tabBitmap = null;
			}

			base.Dispose( disposing );
		}
		#endregion //Dispose

		#region GetProperties

		/// <summary>
		/// Returns the properties for the currently selected item.
		/// </summary>
		public override PropertyDescriptorCollection GetProperties(object component, Attribute[] attributes)
		{
			// Forwards to the context overload with no context; the result does not depend on
			// context.
			return this.GetProperties( null, component, attributes );
		}

		/// <summary>
		/// Returns the properties for the currently selected item.
		/// </summary>
		public override PropertyDescriptorCollection GetProperties( ITypeDescriptorContext context, object component, Attribute[] attributes )
		{
			UltraDockManager manager = this.DockManager;

			// The selected component is mapped back to its pane; anything that is not a control or
			// is not in the manager yields null and no properties.
			DockableControlPane controlPane = manager == null 
				? null 
				: manager.PaneFromControl( component as Control );

			// make sure that we have a manager and control
			if ( manager == null || controlPane == null )
				return null;

			// get the actual collection of properties
			TypeConverter converter = TypeDescriptor.GetConverter( controlPane );

			// The pane's type converter supplies the list, filtered by the requested attributes,
			// so properties that the converter adds or hides apply here too.
			PropertyDescriptorCollection originalList = 
				converter.GetProperties( null, controlPane, attributes );

			ArrayList list = new ArrayList();

			// create a list of our own properties
			foreach ( PropertyDescriptor descriptor in originalList )
			{
				// ignore the control property
				if ( descriptor.Name == "Control" )
					continue;

				// Control is skipped above because on this tab it would name the selected control
				// itself; each attribute set is copied into a fresh array for the wrapper.
				AttributeCollection attribs = descriptor.Attributes;
				Attribute[] newAttribs = new Attribute[ attribs.Count ];
				attribs.CopyTo( newAttribs, 0 );

				// The wrapper gets the pane as the target of every call and the control only for
				// ComponentType.
				ForwardingPropertyDescriptor propDesc = 
					new ForwardingPropertyDescriptor( controlPane, component, descriptor, newAttribs );

				list.Add( propDesc );
			}

			PropertyDescriptor[] arrProperties = (PropertyDescriptor[]) list.ToArray( typeof( PropertyDescriptor ) );

			PropertyDescriptorCollection collection = new PropertyDescriptorCollection( arrProperties );

			return collection;
		}
		#endregion // GetProperties

		#region Bitmap

		/// <summary>
		/// Returns the bitmap to display
		/// </summary>
		public override System.Drawing.Bitmap Bitmap
		{
			get
			{
				return this.tabBitmap;
			}	
		}

		#endregion // Bitmap

		#region TabName
		/// <summary>
		/// Returns the tab name to display
		/// </summary>
		public override string TabName
		{
			get
			{
				// The tab caption is read from the shared string resources under the
				// ControlPanePropertyTabName key.
				return Infragistics.Shared.ResourceStrings.GetString("ControlPanePropertyTabName");
			}
		}
		#endregion // TabName
		#endregion //Base Overrides

	}
}
