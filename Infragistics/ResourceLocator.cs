/// <summary>
/// Holds the base name of the assembly's string resources.
/// </summary>
internal class ResourceLocator
{
	/// <summary>
	/// Base name under which the assembly's embedded string table is looked up.
	/// </summary>
	public const string ResourceBaseName = "Infragistics.Win.UltraWinTree.strings";
}
