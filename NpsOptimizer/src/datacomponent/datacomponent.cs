// Native data components: a DataComponent head (+8 changed flag, +12 ComponentType, +16 name),
// followed by each kind's own slots.
namespace datacomponent
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [StructLayout(LayoutKind.Sequential, Size = 4), NativeCppClass]
    internal struct ComponentType { }

    [StructLayout(LayoutKind.Sequential, Size = 44), NativeCppClass]
    internal struct DataComponent { }

    /// <summary>
    /// +44 the member count, +48 the members (a std.TreeBase), +60 the walking position (a
    /// std.TreeBase.iterator).
    /// </summary>
    [StructLayout(LayoutKind.Explicit, Size = 68), NativeCppClass]
    internal struct Set
    {
        [FieldOffset(44)]
        internal int numberOfMembers;
    }

    [StructLayout(LayoutKind.Sequential, Size = 76), NativeCppClass]
    internal struct SetOnSet { }

    /// <summary>+48 its set, +52 its values (a std.TreeMap keyed by member).</summary>
    [StructLayout(LayoutKind.Sequential, Size = 64), NativeCppClass]
    public struct Table1D { }

    /// <summary>+52 set X, +56 set Y, +60 its values.</summary>
    [StructLayout(LayoutKind.Sequential, Size = 72), NativeCppClass]
    public struct Table2D { }

    /// <summary>+56 set X, +60 set Y, +64 set Z, +68 its values.</summary>
    [StructLayout(LayoutKind.Sequential, Size = 80), NativeCppClass]
    public struct Table3D { }
}

namespace npsopt
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [StructLayout(LayoutKind.Sequential, Size = 4), NativeCppClass]
    internal struct NpsOptName { }
}

[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Size = 44), System.Runtime.CompilerServices.NativeCppClass]
internal struct NpsOptBlock { }
