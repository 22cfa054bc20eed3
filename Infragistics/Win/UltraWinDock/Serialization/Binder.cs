/*
 * Resolves saved layout type names recorded against the docking assembly to the copy of that
 * assembly loaded now, so they bind to the current types; every other assembly name is passed to
 * the base binder.
 */
namespace Infragistics.Win.UltraWinDock.Serialization
{
	/// <summary>
	/// Class used to bind to assemblies by name
	/// </summary>
	public class Binder : Infragistics.Win.Serialization.Binder
	{
		/// <summary>
		/// Binds a given typename and assemblyname to a Type instance
		/// </summary>
		/// <param name="assemblyName">fully qualified assembly name</param>
		/// <param name="typeName">type name to bind</param>
		/// <returns>Resolved Type instance</returns>
		public override System.Type BindToType(System.String assemblyName, System.String typeName)
		{
			// Only an exact match on the simple name is redirected; a fully qualified name for
			// this assembly goes to the base binder.
			if (assemblyName != "Infragistics.Win.UltraWinDock")
				return base.BindToType( assemblyName, typeName );
            
			System.Type typeToDeserialize = null;

            // Take the full name of the assembly that is currently loaded.
            try
            {
                assemblyName = typeof(UltraDockManager).Assembly.FullName;
            }
            catch
            {
                // Fall back to the versioned assembly name.
                assemblyName += ".v2";
            }

			// This Type.GetType overload returns null rather than throwing when the type cannot be
			// found.
			typeToDeserialize = System.Type.GetType( System.String.Format( "{0}, {1}", typeName, assemblyName ) );

			return typeToDeserialize;
		}
	}
}
