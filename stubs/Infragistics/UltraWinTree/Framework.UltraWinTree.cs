// Stands in for framework members only the tree calls.
namespace Infragistics.Shared
{
	public abstract partial class SubObjectsCollectionBase
	{
		internal int _internalAdd( object value )
		{
			return this.InternalAdd( value );
		}
	}
}
