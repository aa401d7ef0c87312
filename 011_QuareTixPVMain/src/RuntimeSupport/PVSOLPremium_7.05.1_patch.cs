/*
 * Declares an internal module initializer whose static constructor, instance constructor and
 * Initialize method all have empty bodies and are marked as non-inlinable.
 */
using System.Runtime.CompilerServices;

namespace RuntimeSupport
{
	internal class ModuleInitializer
	{
		private static bool initialized;

		[MethodImpl(MethodImplOptions.NoInlining)]
		static ModuleInitializer()
		{
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public ModuleInitializer()
		{
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static void Initialize()
		{
		}
	}
}
