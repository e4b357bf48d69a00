// Native layouts that the helpers of Module1 read by offset (32-bit: every pointer is a 4-byte slot).
namespace std
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Declares no fields, so code can reach the contents only by byte offset from a pointer. The
    /// Size of 28, seven 4-byte slots, alone decides how many bytes the runtime reserves for a
    /// value of this type.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 28), NativeCppClass]
    internal struct ResourceHandle { }

    /// <summary>
    /// Two 4-byte slots with no named parts; like every iterator-sized type in this namespace it is
    /// exactly 8 bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct StringIterator { }

    /// <summary>
    /// Seven 4-byte slots, the same 28 bytes as ResourceHandle, HfValue and HiValue.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 28), NativeCppClass]
    internal struct StringBlock { }

    /// <summary>
    /// Four 4-byte slots (16 bytes), matching VectorBase and the three owner types below.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 16), NativeCppClass]
    internal struct NameVector { }

    /// <summary>
    /// Same 16-byte footprint as NameVector; no relation between the two is stated by the code
    /// beyond their equal size.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 16), NativeCppClass]
    internal struct VectorBase { }

    /// <summary>
    /// SubrangeOwner, SetSubrangeOwner and MultiSetSubrangeOwner all reserve 16 bytes, so a pointer
    /// to any of them steps over the same four slots.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 16), NativeCppClass]
    internal struct SubrangeOwner { }

    [StructLayout(LayoutKind.Sequential, Size = 16), NativeCppClass]
    internal struct SetSubrangeOwner { }

    [StructLayout(LayoutKind.Sequential, Size = 16), NativeCppClass]
    internal struct MultiSetSubrangeOwner { }

    /// <summary>
    /// TreeBase is three 4-byte slots (12 bytes). Set places one at +48, so it ends at +60, where
    /// Set's walking position begins. That position's 8 bytes then reach +68, which is exactly
    /// Set's Size, so resizing TreeBase would push Set's iterator past the end of Set.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct TreeBase
    {
        /// <summary>
        /// Both nested iterator kinds are two 4-byte slots. Every nested iterator and
        /// const_iterator in this namespace has this same 8-byte size.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct iterator { }
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct const_iterator { }
    }

    /// <summary>
    /// TreeMap matches TreeBase at 12 bytes, and each table ends exactly on its values map.
    /// Table1D's values at +52 end at 64, Table2D's at +60 end at 72, and Table3D's at +68 end at
    /// 80, so a change here shifts all three tables' Sizes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct TreeMap
    {
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct iterator { }
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct const_iterator { }
    }

    /// <summary>
    /// Same 12-byte head and 8-byte iterators as TreeBase and TreeMap.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct TreeSet
    {
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct iterator { }
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct const_iterator { }
    }

    /// <summary>
    /// Same 12-byte head and paired 8-byte iterators as the other tree containers.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct TreeMultiSet
    {
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct iterator { }
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct const_iterator { }
    }

    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct TreeMultiMap
    {
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct iterator { }
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct const_iterator { }
    }

    /// <summary>
    /// AaContainer and AbContainer expose only a const_iterator, unlike the tree maps above, which
    /// expose both kinds.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct AaContainer
    {
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct const_iterator { }
    }

    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct AbContainer
    {
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct const_iterator { }
    }

    /// <summary>
    /// Same 12-byte head and iterator pair as the other maps.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct TypeNameMap
    {
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct iterator { }
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct const_iterator { }
    }

    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct NameVectorMap
    {
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct iterator { }
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct const_iterator { }
    }

    /// <summary>
    /// Instead of iterators, this container nests two 8-byte pair types, PairValue and
    /// PairValueZero.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct MapContainer
    {
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct PairValue { }
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct PairValueZero { }
    }

    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct NameComponentMap
    {
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct iterator { }
        [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
        internal struct const_iterator { }
    }

    /// <summary>
    /// LhContainer, GqContainer and NodeListHead share the 12-byte head size of the trees but
    /// declare no nested iterator types.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct LhContainer { }

    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct GqContainer { }

    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct NodeListHead { }

    /// <summary>
    /// All three copy types are 12 bytes whatever the table's dimension, while Table1D, Table2D and
    /// Table3D grow from 64 to 72 to 80.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct Table1DCopy { }

    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct Table2DCopy { }

    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct Table3DCopy { }

    /// <summary>
    /// Another 12-byte head with no nested types.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 12), NativeCppClass]
    internal struct CopyBlock { }

    /// <summary>
    /// The outer struct has no Size and no fields; only the nested _Node carries a byte count (44
    /// here), so node reads must use the _Node of the matching tree.
    /// </summary>
    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct TreeNode
    {
        [StructLayout(LayoutKind.Sequential, Size = 44), NativeCppClass]
        internal struct _Node { }
    }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct TreeNodeBase
    {
        /// <summary>
        /// Nodes of this tree are 72 bytes, the largest _Node in this namespace; reading them with
        /// another tree's node size would misplace each later node.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Size = 72), NativeCppClass]
        internal struct _Node { }
    }

    /// <summary>
    /// CvNode and CwTree nodes are both 48 bytes, the same size as the TypeNameTree and JhTree
    /// nodes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct CvNode
    {
        [StructLayout(LayoutKind.Sequential, Size = 48), NativeCppClass]
        internal struct _Node { }
    }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct CwTree
    {
        [StructLayout(LayoutKind.Sequential, Size = 48), NativeCppClass]
        internal struct _Node { }
    }

    /// <summary>
    /// The 48-byte node is 16 bytes larger than the 32-byte TypeNamePair.
    /// </summary>
    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct TypeNameTree
    {
        [StructLayout(LayoutKind.Sequential, Size = 48), NativeCppClass]
        internal struct _Node { }
    }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct JhTree
    {
        [StructLayout(LayoutKind.Sequential, Size = 48), NativeCppClass]
        internal struct _Node { }
    }

    /// <summary>
    /// The 36-byte node is 16 bytes larger than the 20-byte NameVectorPair, the same 16-byte gap
    /// seen for TypeNameTree.
    /// </summary>
    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct NameVectorTree
    {
        [StructLayout(LayoutKind.Sequential, Size = 36), NativeCppClass]
        internal struct _Node { }
    }

    /// <summary>
    /// The 24-byte node is 16 bytes larger than the 8-byte NameComponentPair; LuNode's node is also
    /// 24 bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct NameComponentTree
    {
        [StructLayout(LayoutKind.Sequential, Size = 24), NativeCppClass]
        internal struct _Node { }
    }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct LuNode
    {
        [StructLayout(LayoutKind.Sequential, Size = 24), NativeCppClass]
        internal struct _Node { }
    }

    /// <summary>
    /// ValueHolder has the same 32 bytes as TypeNamePair and HlInfo.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 32), NativeCppClass]
    internal struct ValueHolder { }

    [StructLayout(LayoutKind.Sequential, Size = 32), NativeCppClass]
    internal struct TypeNamePair { }

    /// <summary>
    /// At 20 bytes this is the only size here that is an odd number of 4-byte slots: five.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 20), NativeCppClass]
    internal struct NameVectorPair { }

    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct NameComponentPair { }

    /// <summary>
    /// HfValue and HiValue both take seven 4-byte slots, 28 bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 28), NativeCppClass]
    internal struct HfValue { }

    [StructLayout(LayoutKind.Sequential, Size = 28), NativeCppClass]
    internal struct HiValue { }

    /// <summary>
    /// Eight 4-byte slots, 32 bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 32), NativeCppClass]
    internal struct HlInfo { }

    /// <summary>
    /// Six 4-byte slots, 24 bytes, with no fields declared.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 24), NativeCppClass]
    internal struct ios_base { }

    /// <summary>
    /// Each range type through SetIterator2 is two 4-byte slots, 8 bytes, the same as the nested
    /// iterators.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct TreeMapRange { }

    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct TreeSetRange { }

    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct SetRange { }

    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct SetRangeKey { }

    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct MultiSetRange { }

    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct MultiSetRangeKey { }

    /// <summary>
    /// VectorDistance is 8 bytes like the ranges.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct VectorDistance { }

    /// <summary>
    /// NameIterator, SetIterator and SetIterator2 are top-level 8-byte types, separate from the
    /// iterators nested inside the trees.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct NameIterator { }

    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct SetIterator { }

    [StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
    internal struct SetIterator2 { }

    /// <summary>
    /// MapState, SetState and ListState each hold a single 4-byte slot, one pointer wide on this
    /// 32-bit layout.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 4), NativeCppClass]
    internal struct MapState { }

    [StructLayout(LayoutKind.Sequential, Size = 4), NativeCppClass]
    internal struct SetState { }

    [StructLayout(LayoutKind.Sequential, Size = 4), NativeCppClass]
    internal struct ListState { }

    /// <summary>
    /// HeadPointer and NodeCursor are likewise one 4-byte slot.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 4), NativeCppClass]
    internal struct HeadPointer { }

    [StructLayout(LayoutKind.Sequential, Size = 4), NativeCppClass]
    internal struct NodeCursor { }

    /// <summary>
    /// From here on no Size is given and no fields are declared, so these structs only name a type.
    /// They reserve none of the native layout's slots and cannot be read by offset like the sized
    /// types above.
    /// </summary>
    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct AllocTag { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct AllocatorRef { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct BlockAllocatorView { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct BufferTag { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct CvLinkAllocator { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct CvNodeDeallocator { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct CwNodeDeallocator { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct DequeAllocator { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct EmptyTag { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct LockTag { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct LuLinkAllocator { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct NodeBase { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct NodeRef { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct OoHandle { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct OpHandle { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct PairListScaffold { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct PendingList { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct SetPairScaffold { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct SourceRef { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct StateTag { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct TagAllocatorView { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct TextWriter { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct TreeAllocator { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct TreeOwner { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct VectorAllocatorView { }

    /// <summary>
    /// _Container_base carries no Size, unlike the 12-byte heads above.
    /// </summary>
    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct _Container_base { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct _Different_checked_iterator_base_type_tag { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct _Nonscalar_ptr_iterator_tag { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct _Range_checked_iterator_tag { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct _Swap_move_tag { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct _Unchanged_checked_iterator_base_type_tag { }

    /// <summary>
    /// The iterator tag types, like the others in this group, have no Size and hold no data.
    /// </summary>
    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct forward_iterator_tag { }

    [StructLayout(LayoutKind.Sequential), NativeCppClass]
    internal struct random_access_iterator_tag { }
}
