/*
 * Declares value types marked as native C++ classes for interop. Only NativeHandle holds fields
 * and does work: it releases the pointer it holds and zeroes its bookkeeping. The other structs
 * define CopyAssign methods with empty bodies, so assigning one of them changes nothing.
 */
namespace std
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Size 16 matches the four 4-byte int fields declared below, laid out in order.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 16), NativeCppClass]
    internal struct NativeHandle
    {
        private int reserved;
        internal uint ptr;
        internal int first;
        internal int last;

        [SpecialName]
        public static unsafe void CopyAssign(NativeHandle* c, NativeHandle* t) {
            // Assignment passes both handles to InitEmptyList instead of copying ptr, first and
            // last field by field.
            Module1.InitEmptyList(c, t);
        }

        [SpecialName]
        public static unsafe void Release(NativeHandle* c) {
            // A zero ptr skips the delete, and the fields are zeroed afterwards, so calling
            // Release twice on one handle deletes at most once.
            if (c->ptr != 0) {
                Module1.delete(c->ptr);
            }
            c->ptr = 0;
            c->first = 0;
            c->last = 0;
        }
    }

    [NativeCppClass]
    internal struct NativeRecordQ
    {
        [SpecialName]
        public static unsafe void CopyAssign(NativeRecordQ* c, NativeRecordQ* t) {
        }
    }

    [NativeCppClass]
    internal struct NativeRecordS
    {
        [SpecialName]
        public static unsafe void CopyAssign(NativeRecordS* c, NativeRecordS* t) {
        }
    }

    [NativeCppClass]
    internal struct SetPointerAllocator
    {
        [SpecialName]
        public static unsafe void CopyAssign(SetPointerAllocator* c, SetPointerAllocator* t) {
        }
    }

    [NativeCppClass]
    internal struct NativeRecordF
    {
        [SpecialName]
        public static unsafe void CopyAssign(NativeRecordF* c, NativeRecordF* t) {
        }
    }

    [NativeCppClass]
    internal struct NameAllocator
    {
        [SpecialName]
        public static unsafe void CopyAssign(NameAllocator* c, NameAllocator* t) {
        }
    }

    [NativeCppClass]
    internal struct TypeNameNodeAllocator
    {
        [SpecialName]
        public static unsafe void CopyAssign(TypeNameNodeAllocator* c, TypeNameNodeAllocator* t) {
        }
    }

    [NativeCppClass]
    internal struct NameVectorNodeAllocator
    {
        [SpecialName]
        public static unsafe void CopyAssign(NameVectorNodeAllocator* c, NameVectorNodeAllocator* t) {
        }
    }
}
