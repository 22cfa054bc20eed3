/*
 * Redirects deserialization type lookups for the tree assembly to the copy of that assembly
 * already loaded, and passes every other assembly name to the base binder unchanged.
 */
using System;

namespace Infragistics.Win.UltraWinTree.Serialization
{
    /// <summary>
    /// Class used to resolve Assembly and Type names.
    /// </summary>
    public class Binder : Infragistics.Win.Serialization.Binder
    {
        /// <summary>
        /// Gets reference to serialized type.
        /// </summary>
        /// <param name="assemblyName">The name of the assembly.</param>
        /// <param name="typeName">The type name to resolve</param>
        /// <returns>Class object for requested data type.</returns>
        public override Type BindToType(string assemblyName, string typeName)
        {
            // Only the exact short name is remapped, which is the name ImagesCollection writes
            // when it serializes; any other form of the name goes to the base binder.
            if ( assemblyName != "Infragistics.Win.UltraWinTree" )
                return base.BindToType( assemblyName, typeName);

            Type type = null;
            try
            {
                // Using the loaded assembly's full name makes the lookup resolve against the
                // running copy.
                assemblyName = typeof( Infragistics.Win.UltraWinTree.UltraTree ).Assembly.FullName;
            }
            catch
            {
                // If reading the loaded assembly's name throws, the suffix ".v2" is appended to
                // the requested name instead.
                assemblyName += ".v2";
            }

            // This overload of Type.GetType returns null when the type cannot be found, so callers
            // can receive null here.
            type = Type.GetType( string.Format( "{0}, {1}", typeName, assemblyName ) );
            return type;
        }
    }
}
