// Stands in for the suite's design-time editors, converters and property-page attribute. They
// are named only in attributes; run-time code never uses them.
using System;
using System.ComponentModel;
using System.Drawing.Design;

namespace Infragistics.Shared
{
	public partial class AboutDialogEditor : UITypeEditor
	{
	}

	public partial class PrimitiveTypeUITypeEditor : UITypeEditor
	{
	}

	public partial class PrimitiveTypeConverter : TypeConverter
	{
	}

	[AttributeUsage( AttributeTargets.Class, AllowMultiple = true )]
	public partial class UltraPropertyPageAttribute : Attribute
	{
		private string tabCaption;
		private object editorType;

		public UltraPropertyPageAttribute( string tabCaption, Type ultraPropControlType )
		{
			this.tabCaption = tabCaption;
			this.editorType = ultraPropControlType;
		}

		public UltraPropertyPageAttribute( string tabCaption, string ultraPropControlType )
		{
			this.tabCaption = tabCaption;
			this.editorType = ultraPropControlType;
		}

		public virtual string TabCaption { get { return this.tabCaption; } }
	}
}
