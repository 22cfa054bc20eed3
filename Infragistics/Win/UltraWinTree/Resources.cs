/*
 * Exposes the assembly's shared resource customizer publicly, so application code can register
 * custom strings that later lookups return in place of the built-in ones.
 */
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// List of resource strings related to the WinTree control.
	/// </summary>
	public class Resources
	{
		/// <summary>
		/// Initializes a new <see cref="Resources"/>
		/// </summary>
		public Resources()
		{
		}
		
		/// <summary>
		/// Retrieves the <see cref="Infragistics.Shared.ResourceCustomizer"/> instance related to the WinTree assembly.
		/// </summary>
		public static Infragistics.Shared.ResourceCustomizer Customizer
		{
			// Every caller receives the same static instance, so a customization made through it
			// affects all later lookups.
			get {return ResourceCustomizerHolder.Customizer;}
		}
	}
}
