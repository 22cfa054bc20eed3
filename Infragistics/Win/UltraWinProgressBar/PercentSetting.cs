using System;
using System.Drawing.Design;
using System.Collections;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Infragistics.Shared;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Security.Permissions;
using System.Reflection;
using System.Globalization;
#if _EXPORTER
using AppStyling = Infragistics.Win.AppStyling.Runtime;
#else
using AppStyling = Infragistics.Shared.AppStyling;
#endif

namespace Infragistics.Win.UltraWinProgressBar
{
	#region PercentSetting class

	/// <summary>
	/// Represents a setting on the <see cref="UltraProgressBar">UltraProgressBar</see>.
	/// </summary>
	[TypeConverter(typeof(PercentSetting.PercentSettingTypeConverter))]
	public class PercentSetting : SubObjectBase, IComparable
	{
		#region Constructor

		/// <summary>
		/// Initializes a new <see cref="PercentSetting"/>
		/// </summary>
		public PercentSetting() 
		{
		}

		#endregion Constructor

		#region Fields...
	
		private decimal percent = 0;

		AppearanceHolder appearance = null;
		AppearanceHolder fillAppearance = null;

		AppearancesCollection appearances = null;
	
		#endregion Fields...

		#region Properties

			#region Percent
		/// <summary>
		/// Percentage to set
		/// </summary>
		[Category( "Behavior" )]
		[Description("The maximum percentage at which the appearances will be applied.")]
		public decimal Percent
		{
			get
			{
				return this.percent;
			}

			set
			{
				if ( this.percent != value )
				{
					this.percent = value;
					this.NotifyPropChange( ProgressBarPropertyIds.Percent );
				}
			}
		}
		#endregion Percent

			#region Appearance	

		/// <summary>
		/// Returns or sets an appearance object that defines the settings for an appearance.
		/// </summary>
		/// <seealso cref="HasAppearance"/>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="Appearances"/>
		/// <seealso cref="ResetAppearance"/>
		/// <seealso cref="ShouldSerializeAppearance"/>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraProgressBar_P_Appearance")]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public Infragistics.Win.AppearanceBase Appearance
		{
			get
			{
				if ( this.appearance == null )
				{
					this.appearance = new AppearanceHolder();
					this.appearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				this.appearance.Collection = this.Appearances;
				return this.appearance.Appearance;
			}
			set
			{
				if ( (null == this.appearance) ||
					!this.appearance.HasAppearance ||
					value != this.appearance.Appearance )
				{
					if ( this.appearance == null )
					{
						this.appearance = new AppearanceHolder();
						this.appearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
					this.appearance.Collection = this.Appearances;
					this.appearance.Appearance = value;
					this.NotifyPropChange(ProgressBarPropertyIds.Appearance);
				}
			}
		}

		/// <summary>
		/// Returns true if an appearance object has been created for this object, false otherwise
		/// </summary>
		/// <remarks>
		/// <p class="body">The <see cref="UltraControlBase.HasAppearance"/> property returns a boolean value that determines 
		/// whether an AppearanceBase object reference exists. If the property returns true, you can use the <see cref="UltraControlBase.Appearance"/> 
		/// property to return the reference from the Appearances collection.</p>
		/// <seealso cref="Appearance"/>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="Appearances"/>
		/// <seealso cref="ResetAppearance"/>
		/// <seealso cref="ShouldSerializeAppearance"/>
		/// </remarks>
		[Browsable(false)]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public bool HasAppearance
		{
			get
			{
				return null != this.appearance && this.appearance.HasAppearance;
			}
		}

		/// <summary>
		/// Indicates if the setting should be serialized. 
		/// </summary>
		/// <returns>A boolean indicating whether or not to serialize the setting.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeAppearance()
		{
			return this.HasAppearance && this.appearance.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance property back to its virgin state. Resetting causes the type of setting this is to no longer define a value
		/// for the specific property/appearance
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance()
		{
			if (this.HasAppearance)
			{
				this.appearance.Reset();
				this.NotifyPropChange(ProgressBarPropertyIds.Appearance);
			}
		}
		#endregion Appearance

			#region FillAppearance	

		/// <summary>
		/// Returns or sets an appearance object that defines the settings for an appearance.
		/// </summary>
		/// <seealso cref="HasFillAppearance"/>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="UltraProgressBar.Appearances"/>
		/// <seealso cref="ResetFillAppearance"/>
		/// <seealso cref="ShouldSerializeFillAppearance"/>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraProgressBar_P_FillAppearance")]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public Infragistics.Win.AppearanceBase FillAppearance
		{
			get
			{
				if ( this.fillAppearance == null )
				{
					this.fillAppearance = new AppearanceHolder();
					this.fillAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				this.fillAppearance.Collection = this.Appearances;
				return this.fillAppearance.Appearance;
			}
			set
			{
				if ( ( null == this.fillAppearance ) ||
					!this.fillAppearance.HasAppearance ||
					value != this.fillAppearance.Appearance )
				{
					if ( this.fillAppearance == null )
					{
						this.fillAppearance = new AppearanceHolder();
						this.fillAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
					this.fillAppearance.Collection = this.Appearances;
					this.fillAppearance.Appearance = value;
					this.NotifyPropChange(ProgressBarPropertyIds.FillAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true if an appearance object has been created for this object, false otherwise
		/// </summary>
		/// <remarks>
		/// <p class="body">The <see cref="UltraControlBase.HasAppearance"/> property returns a boolean value that determines 
		/// whether an AppearanceBase object reference exists. If the property returns true, you can use the <see cref="UltraControlBase.Appearance"/> 
		/// property to return the reference from the Appearances collection.</p>
		/// <seealso cref="FillAppearance"/>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="Appearances"/>
		/// <seealso cref="ResetFillAppearance"/>
		/// <seealso cref="ShouldSerializeFillAppearance"/>
		/// </remarks>
		[Browsable(false)]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public bool HasFillAppearance
		{
			get
			{
				return null != this.fillAppearance && this.fillAppearance.HasAppearance;
			}
		}

		/// <summary>
		/// Indicates if the setting should be serialized. 
		/// </summary>
		/// <returns>A boolean indicating whether or not to serialize the setting.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeFillAppearance()
		{
			return this.HasFillAppearance && this.fillAppearance.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance property back to its virgin state. Resetting causes the type of setting this is to no longer define a value
		/// for the specific property/appearance
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetFillAppearance()
		{
			if (this.HasFillAppearance)
			{
				this.fillAppearance.Reset();
				this.NotifyPropChange(ProgressBarPropertyIds.FillAppearance);
			}
		}
		#endregion FillAppearance

			#region Appearances		
		
		/// <summary>
		/// Returns the color collection associated with this object.
		/// </summary>
		[Browsable(false)]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public AppearancesCollection Appearances
		{
			get
			{
				return this.appearances;
			}
			set
			{
				this.appearances = value;

				if ( this.appearance != null )
				{
					this.appearance.Collection = value;
				}

				if (this.fillAppearance != null)
				{
					this.fillAppearance.Collection = value;
				}
			}
		}
		#endregion Appearances

		#endregion Properties 

		#region Methods

			#region CompareTo

		/// <summary>
		/// Compares the setting to the passed in instance.
		/// </summary>
		/// <param name="obj">The object to compare to.</param>
		/// <returns>An integer representing how the objects compared.</returns>
		public virtual int CompareTo( object obj )
		{
			PercentSetting s = obj as PercentSetting;

			if ( s == null )
				return 1;

			return this.Percent.CompareTo( s.Percent );
		}

		#endregion CompareTo

		#endregion Methods

		#region Base Class Overrides...
		/// <summary>
		/// Invoked when a property of the object has been
		/// changed. Notifies any listeners of the change
		/// by firing the <see cref="SubObjectPropChangeHandler"/>
		/// event.
		/// </summary>
		/// <param name="propChange">Contains information about the change</param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
		{
			if ( this.HasAppearance && propChange.Source == this.appearance.RootAppearance)
			{
				this.NotifyPropChange( ProgressBarPropertyIds.Appearance, propChange );
			}
			else if (this.HasFillAppearance && propChange.Source == this.fillAppearance.RootAppearance)
			{
				this.NotifyPropChange( ProgressBarPropertyIds.FillAppearance, propChange );
			}
		}







		#endregion Base Class Overrides

		#region Standard ToString Override

		/// <summary>
		/// Summary description for ToString
		/// </summary>
		/// <returns>A formatted string with the state of the object.</returns>
		public override string ToString()
		{
			return string.Format( "PercentSetting [Percent = {0}]", this.Percent );
		}

		#endregion Standard ToString Override

		#region PercentSettingTypeConverter

		/// <summary>
		/// TypeConverter for the Percent setting
		/// </summary>
		public sealed class PercentSettingTypeConverter : ExpandableObjectConverter
		{
			/// <summary>
			/// Indicates if the setting can be converted
			/// </summary>
			/// <param name="context">Describes the context of the edit.</param>
			/// <param name="destinationType">The type being queried for support.</param>
			/// <returns>A bool indicating if it can be converted.</returns>
			public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) 
			{
				if ( destinationType == typeof( System.ComponentModel.Design.Serialization.InstanceDescriptor ) )
					return true;
			    
				return base.CanConvertTo(context, destinationType);
			}
			/// <summary>
			/// Converts the setting into a designer serializable form.
			/// </summary>
			/// <param name="context">Describes the context of the edit.</param>
			/// <param name="culture">The culture for the Convert</param>
			/// <param name="value">The value to be converted.</param>
			/// <param name="destinationType">The type this value should be converted to.</param>
			/// <returns>An instance of the setting.</returns>
			public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
			{
				if (destinationType == null)
				{
					throw new ArgumentNullException(StringResources.GetString("LE_ArgumentNullException_173"));
				}

				if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor) && value is PercentSetting)
				{
					// Return a Constructor for this object type
					//
					Type type = typeof(PercentSetting);
					ConstructorInfo ctor = type.GetConstructor(new Type[0]);
			
					if (ctor != null)
					{
						return new InstanceDescriptor(ctor, new object[0], false);
					}
				}

				return base.ConvertTo(context, culture, value, destinationType);
			}
		}
		#endregion  // PercentSettingTypeConverter

	}

	#endregion // PercentSetting class

	#region PercentSettingsCollection

	/// <summary>
	/// Collection of PercentSetting
	/// </summary>
	public class PercentSettingsCollection : SubObjectsCollectionBase, IList
	{
		#region Private Vars

		private AppearancesCollection appearances;

		#endregion Private Vars

		#region Properties


			#region Appearances		
		
		/// <summary>
		/// Returns the color collection associated with this object.
		/// </summary>
		[Browsable(false)]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public AppearancesCollection Appearances
		{
			get
			{
				return this.appearances;
			}
			set
			{
				if ( value == this.appearances )
					return;

				this.appearances = value;

				foreach( PercentSetting p in this )
				{
					p.Appearances = value;
				}
			}
		}
		#endregion Appearances




		#endregion Properties

		#region Base Class Overrides

		/// <summary>
		/// Add method
		/// </summary>
		/// <param name="item"><see cref="PercentSetting"/> to add.</param>
		/// <returns>Index of the added item.</returns>
		public int Add( PercentSetting item )
		{
			return this.AddHelper( item, this.Count, true, true );
		}

		/// <summary>
		/// Method for creating a new setting.
		/// </summary>
		/// <param name="percent">Value for the new setting.</param>
		/// <returns>A new <see cref="PercentSetting"/>.</returns>
		public PercentSetting Add(decimal percent)
		{
			PercentSetting ps = new PercentSetting();
			ps.Percent = percent;

			this.Add(ps);

			return ps;
		}
		
		/// <summary>
		/// Inserts an item at a specified index.
		/// </summary>
		/// <param name="index">Inserts a setting at the specified index.</param>
		/// <param name="item"><see cref="PercentSetting"/> to insert.</param>
		public void Insert(int index, PercentSetting item)
		{
			this.AddHelper(item, index, true, true);
		}

		/// <summary>
		/// Removes a <see cref="PercentSetting"/> from the collection
		/// </summary>
		/// <param name="item"><see cref="PercentSetting"/> to remove.</param>
		public void Remove(PercentSetting item)
		{
			if ( item != null )
				item.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

			this.InternalRemove( item );
		}

		/// <summary>
		/// Removes a <see cref="PercentSetting"/> from the collection
		/// </summary>
		/// <param name="index">Index of <see cref="PercentSetting"/> to remove.</param>
		public void RemoveAt(int index)
		{
			this.Remove( this[index] );
		}

		/// <summary>
		/// Removes all <see cref="PercentSetting"/>s from the collection
		/// </summary>
		public void Clear()
		{
			foreach( PercentSetting p in this )
			{
				p.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			}

			this.InternalClear();
		}


		#region AddHelper

		private int AddHelper( PercentSetting item, int index, bool sort, bool notify )
		{
			if ( item == null )
			{
				throw new ArgumentNullException("item", "A valid 'PercentSetting' must be specified");
			}

			if ( this.Contains( item ) )
			{
				return this.IndexOf( item );
			}

			if ( index < 0 || index > this.Count )
			{
				throw new ArgumentOutOfRangeException("index", index, "Index must be between 0 and " + this.Count);
			}

			item.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			item.Appearances = this.Appearances;
			this.InternalAdd( item );

			if (sort)
				this.List.Sort();

			if (notify)
				this.NotifyPropChange(ProgressBarPropertyIds.PercentSetting);

			return this.IndexOf( item );
		}


		#endregion AddHelper

		
		#region Indexer

		/// <summary>
		/// Returns the PercentSetting at a given index.
		/// </summary>
		public PercentSetting this[int index]
		{
			get
			{
				return this.GetItem( index ) as PercentSetting;
			}
		}

		/// <summary>
		/// Indexer for PercentSetting settings. Returns the last PercentSetting whose percent is
		/// lower than or equal to the percent that's passed in. If there are no PercentSetting
		/// settings with values lower or equal to the percent that's passed in then null will be
		/// returned.
		/// </summary>
		public PercentSetting this[ decimal percent ]
		{
			get
			{
				for ( int i = this.Count - 1; i >= 0; i-- )
				{
					PercentSetting setting = this[ i ];
					if ( setting.Percent <= percent )
					{
						return setting;
					}
				}

				return null;
			}
		}

		#endregion // Indexer

		/// <summary>
		/// Return or sets the array of percent settings in this collection.
		/// </summary>
		/// <value>The array of percent settings.</value>
		public override object[] All
		{
			get
			{
				return base.All;
			}
			set
			{
				throw new NotSupportedException();
			}
		}

		/// <summary>
		/// Invoked to create the array of percent settings in this collection.
		/// </summary>
		/// <returns>Array of percent settings.</returns>
		protected override object[] CreateArray() 
		{ 
			return new PercentSetting[ this.Count ]; 
		}

		/// <summary>
		/// Invoked when a property of a Percent setting has changed.
		/// </summary>
		/// <param name="propChange">Contains information about the change.</param>
		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			if ( propChange.Source is PercentSetting )
			{
				if ( propChange.PropId is ProgressBarPropertyIds && 
					(ProgressBarPropertyIds)propChange.PropId == ProgressBarPropertyIds.Percent )
					this.List.Sort();

				this.NotifyPropChange( ProgressBarPropertyIds.PercentSetting, propChange );
			}
		}

		/// <summary>
		/// The initial capacity of the collection. The collection gets trimmed to the final number of elements.
		/// </summary>
		protected override int InitialCapacity
		{
			get
			{
				return 4;
			}
		}

		/// <summary>
		/// Indicates whether or not the collection is read-only.
		/// </summary>
		public override bool IsReadOnly 
		{
			get 
			{ 
				return false; 
			} 
		}

		#region IList Implementation

		int IList.Add( object element )
		{
			return this.Add( element as PercentSetting );
		}

		void IList.Insert( int index, object element )
		{
			this.Insert( index, element as PercentSetting );
		}

		bool IList.IsFixedSize
		{
			get 
			{
				return false; 
			}
		}

		void IList.Remove( object element )
		{
			this.Remove( element as PercentSetting );
		}

		object IList.this[ int index ]
		{
			get 
			{
				return this[ index ]; 
			}
			set 
			{
				throw new NotSupportedException(); 
			}
		}

		bool IList.Contains( object element )
		{
			return this.Contains( element );
		}

		#endregion

		#endregion Base Class Overrides
	}

	#endregion // PercentSettingsCollection
}
