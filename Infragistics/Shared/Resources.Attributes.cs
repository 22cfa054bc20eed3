/*
 * Design-time attributes whose stored text is a resource name rather than display text. The
 * category, description and property-page tab caption each look up that name through
 * ResourceStringManager's resource methods, which bypass the customizer. The category relies on
 * CategoryAttribute's own one-time call to GetLocalizedString. The description caches its lookup
 * with a flag, replacing the stored value on first read. The tab caption performs the lookup on
 * every read.
 */
using System;
using System.ComponentModel;
using Infragistics.Shared;




namespace Infragistics.Shared
{
    #region LocalizedCategoryAttribute

    /// <summary>
    /// CategoryAttribute (LOCALIZED)
    /// </summary>
    [AttributeUsage(AttributeTargets.Assembly | AttributeTargets.Module | 
		 AttributeTargets.Class | AttributeTargets.Struct | 
		 AttributeTargets.Enum | AttributeTargets.Constructor | 
		 AttributeTargets.Method | 
		 AttributeTargets.Property | 
		 AttributeTargets.Field | 
		 AttributeTargets.Event | 
		 AttributeTargets.Interface | AttributeTargets.Parameter | 
		 AttributeTargets.Delegate | AttributeTargets.ReturnValue, 
		 AllowMultiple=false, 
		 Inherited=true)]
	internal sealed class LocalizedCategoryAttribute : System.ComponentModel.CategoryAttribute
	{
		#region Constructor

		/// <summary>
		/// Initializes a new instance of the LocalizedCategoryAttribute class using the specified category string.
		/// </summary>
		/// <param name="category">Category.</param>
		public LocalizedCategoryAttribute( string category ) : base( category )
		{
		}
		#endregion // Constructor
		
		#region GetLocalizedString
		/// <summary>
		/// Looks up the localized string similar to <paramref name="value"/>.
		/// </summary>
		/// <param name="value">Value.</param>
		/// <returns>Localized version of <paramref name="value"/>.</returns>
		protected override string GetLocalizedString(string value)
		{
			// CategoryAttribute calls this once, when the category is first read. A null result,
			// meaning the name has no resource, makes the base keep the original name as the
			// category.
			return Infragistics.Shared.ResourceStringManager.GetResourceString(value) ;
		}
		

		#endregion // GetLocalizedString
	}
	#endregion // LocalizedCategoryAttribute

	#region LocalizedDescriptionAttribute

    /// <summary>
    /// DescriptionAttribute ( LOCALIZED )
    /// </summary>
    [AttributeUsage(AttributeTargets.Assembly | AttributeTargets.Module | 
		 AttributeTargets.Class | AttributeTargets.Struct | 
		 AttributeTargets.Enum | AttributeTargets.Constructor | 
		 AttributeTargets.Method | 
		 AttributeTargets.Property | 
		 AttributeTargets.Field | 
		 AttributeTargets.Event | 
		 AttributeTargets.Interface | AttributeTargets.Parameter | 
		 AttributeTargets.Delegate | AttributeTargets.ReturnValue, 
		 AllowMultiple=false, 
		 Inherited=true)]
	internal sealed class LocalizedDescriptionAttribute : System.ComponentModel.DescriptionAttribute
	{
		#region LocalizedDescriptionAttribute

		/// <summary>
		/// Initializes a new instance of the LocalizedDescriptionAttribute class
		/// using the specified description string.
		/// </summary>
		/// <param name="description">Description of the item.</param>
		public LocalizedDescriptionAttribute( string description ) : base( description )
		{
		}
		
		#endregion // LocalizedDescriptionAttribute

		#region LocalizedDescription
	
		/// <summary>
		/// This flag makes the resource lookup happen only on the first read of Description.
		/// </summary>
		private bool lookedUp = false;

		/// <summary>
		/// Returns the value associated with a localized description string.
		/// </summary>
		public override string Description
		{
			get 
			{
				if (!this.lookedUp) 
				{
					// The flag is set before the lookup, so the lookup is not repeated on later
					// reads.
					lookedUp = true;
					// The stored description is treated as a resource name and overwritten with
					// the looked-up text.
					DescriptionValue = Infragistics.Shared.ResourceStringManager.GetResourceString(base.Description);
				}
				// After the first read, this returns the looked-up value stored in
				// DescriptionValue.
				return base.Description;
			}
		}
		#endregion // LocalizedDescription
	}
	#endregion // LocalizedDescriptionAttribute
	
	#region LocalizedPropertyPageAttribute (LOCALIZED)
	/// <summary>
	/// Tells UltraControl which editors to use in its generic (non-Ultra) Properties dialog.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class, AllowMultiple=true)]
	internal sealed class LocalizedPropertyPageAttribute : UltraPropertyPageAttribute
	{
		#region LocalizedPropertyPageAttribute
		/// <summary>
		/// Constructor for the LocalizedPropertyPageAttribute
		/// </summary>
		/// <param name="tabCaption">Caption to display on the tab</param>
		/// <param name="ultraPropControlType">Type of UltraPropPagePropListItem-derived class to use for editing the collection (usually UltraPropPageCollectionPropListItem)</param>
		public LocalizedPropertyPageAttribute(string tabCaption, Type ultraPropControlType) : base(tabCaption, ultraPropControlType)
		{
		}
		
		/// <summary>
		/// Constructor for the LocalizedPropertyPageAttribute
		/// </summary>
		/// <param name="tabCaption">Caption to display on the tab</param>
		/// <param name="ultraPropControlType">UltraPropPagePropListItem-derived class to use for editing the collection (usually UltraPropPageCollectionPropListItem)</param>
		public LocalizedPropertyPageAttribute(string tabCaption, string ultraPropControlType) : base(tabCaption, ultraPropControlType)
		{
		}
		#endregion // LocalizedPropertyPageAttribute
		
		#region TabCaption
		/// <summary>
		/// Caption placed inside tab when Ultra property dialog is launched.
		/// </summary>
		public override string TabCaption 
		{
			// The caption is looked up on every read, with no caching, using the base caption as
			// the resource name.
			get {return Infragistics.Shared.ResourceStringManager.GetResourceString(base.TabCaption);}
		}
		#endregion // TabCaption
	}

    #endregion LocalizedPropertyPageAttribute (LOCALIZED)
}
