/*
 * Turns metadata tokens into runtime type and field handles, resolving each token against the
 * first module of the assembly that holds this class.
 */
namespace RenroVo.Sydarel.OrderCheck {
    internal class MetadataTokenResolver {

        internal static System.RuntimeTypeHandle GetTypeHandle(int token) {
            return ModuleHandle.GetRuntimeTypeHandleFromMetadataToken(token);
        }
        internal static System.RuntimeFieldHandle GetFieldHandle(int token) {
            return ModuleHandle.GetRuntimeFieldHandleFromMetadataToken(token);
        }

        public MetadataTokenResolver()
        {
        }
        /// <summary>
        /// Set once when the class initializes, and both lookups read it.
        /// </summary>
        internal static System.ModuleHandle ModuleHandle = typeof(MetadataTokenResolver).Assembly.GetModules()[0].ModuleHandle;
    }
}
