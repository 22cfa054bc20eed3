/*
 * Holds one static ResourceCustomizer that every resource-string lookup in the assembly consults
 * before falling back to the compiled resources.
 */
using Infragistics.Shared;

// Summary:
//     Holds the resource customizer of the assembly.
internal class ResourceCustomizerHolder
{
	internal static readonly Infragistics.Shared.ResourceCustomizer Customizer = new Infragistics.Shared.ResourceCustomizer();

	public ResourceCustomizerHolder()
	{
	}
}
