/*
 * Supplies the native memory and container primitives that the Module1 helpers run on. One
 * anonymous mapping below 2 GiB serves as a bump-allocated heap with per-size free lists, so any
 * block address fits the int slots the layouts use. Strings are 28-byte records with a 16-byte
 * inline buffer that switch to a heap buffer once they outgrow 15 bytes. Trees are binary search
 * trees hung off a head node whose flag byte marks it as the sentinel. Insert, unlink, lower
 * bound, iteration, erase and copy all take that flag's offset, which differs per node layout, and
 * the vector and stream helpers work on the same raw offsets.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

/// <summary>
/// The native runtime under the helpers of Module1: the heap, strings, tree nodes and vectors,
/// on the 32-bit layouts the helpers read (every pointer a 4-byte int slot).
/// </summary>
internal unsafe partial class Module1
{
    private const uint HeapSize = 256u << 20;
    private static readonly object heapLock = new object();
    /// <summary>
    /// heapNext is the bump pointer and heapEnd the mapping's end; heapEnd 0 means the region is
    /// not yet reserved.
    /// </summary>
    private static long heapNext, heapEnd;
    /// <summary>
    /// Free blocks keyed by rounded size; a freed block is reused only for a request of exactly
    /// that rounded size.
    /// </summary>
    private static readonly Dictionary<uint, Stack<long>> freeBlocks = new Dictionary<uint, Stack<long>>();

    /// <summary>How often the invalid-parameter report was raised; the report returns.</summary>
    internal static int invalidParameterReports;

    /// <summary>
    /// mmap and munmap come from the C library, so this heap needs a POSIX system.
    /// </summary>
    [DllImport("libc", SetLastError = true)]
    private static extern IntPtr mmap(IntPtr addr, UIntPtr length, int prot, int flags, int fd, IntPtr offset);

    [DllImport("libc")]
    private static extern int munmap(IntPtr addr, UIntPtr length);

    /// <summary>
    /// operator new. The helpers keep pointers in int slots, so every block comes from one region
    /// mapped below 2^31; each block carries its size 8 bytes before it.
    /// </summary>
    internal static void* @new(uint size)
    {
        // Rounds up to a multiple of 8 so blocks stay 8-aligned: size 13 becomes 16, and 0 becomes
        // 8 so each call still gets its own block.
        uint rounded = size == 0 ? 8u : (size + 7u) & ~7u;
        lock (heapLock)
        {
            // The region is mapped on the first allocation, inside the lock so only one thread
            // maps it.
            if (heapEnd == 0)
            {
                ReserveHeap();
            }
            Stack<long> blocks;
            // An exact-size free block is reused as it is; its header still holds the size written
            // when it was first carved.
            if (freeBlocks.TryGetValue(rounded, out blocks) && blocks.Count > 0)
            {
                return (void*)blocks.Pop();
            }
            // Counts the 8-byte header; the test is done in long, so it cannot overflow.
            if (heapNext + 8 + rounded > heapEnd)
            {
                throw new OutOfMemoryException("native heap exhausted");
            }
            // The header is the 8 bytes before block, and only its first 4 carry the size, which
            // delete reads back; from a page-aligned start every block stays 8-aligned.
            long block = heapNext + 8;
            *(uint*)(block - 8) = rounded;
            // Space is never handed back to the mapping; freed blocks only go to freeBlocks.
            heapNext = block + rounded;
            return (void*)block;
        }
    }

    /// <summary>
    /// Tries each hint address in turn and keeps the first mapping that lies wholly below
    /// 0x80000000, so every address cast to int stays positive.
    /// </summary>
    private static void ReserveHeap()
    {
        // PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS | MAP_NORESERVE; the address is a hint.
        foreach (long hint in new long[] { 0x10000000, 0x20000000, 0x40000000, 0x08000000 })
        {
            IntPtr region = mmap(new IntPtr(hint), new UIntPtr(HeapSize), 3, 0x4022, -1, IntPtr.Zero);
            long start = region.ToInt64();
            // -1 is mmap's failure value; the whole region must end at or below 2 GiB: a mapping
            // at 0x70000000 ends exactly at 0x80000000 and passes, one at 0x78000000 does not.
            if (start != -1 && start > 0 && start + HeapSize <= 0x80000000L)
            {
                heapNext = start;
                heapEnd = start + HeapSize;
                return;
            }
            // A mapping placed too high is released before the next hint is tried.
            if (start != -1)
            {
                munmap(region, new UIntPtr(HeapSize));
            }
        }
        // Reached only when no hint produced a usable mapping.
        throw new OutOfMemoryException("no native heap below 2 GiB");
    }

    /// <summary>operator delete: the block goes back to the heap; null does nothing.</summary>
    internal static void delete(void* block)
    {
        if (block == null)
        {
            return;
        }
        // Reads the header @new wrote, so the block must have come from @new.
        uint size = *(uint*)((byte*)block - 8);
        lock (heapLock)
        {
            Stack<long> blocks;
            // The first free of a given size creates that size's list.
            if (!freeBlocks.TryGetValue(size, out blocks))
            {
                freeBlocks[size] = blocks = new Stack<long>();
            }
            blocks.Push((long)block);
        }
    }

    /// <summary>
    /// Takes a pointer held in an int slot, the form the tree and string layouts keep them in.
    /// </summary>
    internal static void delete(uint block)
    {
        delete((void*)block);
    }

    /// <summary>Placement delete: the storage belongs to the caller.</summary>
    internal static void delete(void* block, void* place) { }

    /// <summary>
    /// Only counts the report; the caller carries on, e.g. Increment leaves the iterator where it
    /// was.
    /// </summary>
    internal static void _invalid_parameter_noinfo()
    {
        System.Threading.Interlocked.Increment(ref invalidParameterReports);
    }

    // ---- strings: +4 inline buffer or heap pointer, +20 size, +24 capacity (15 while inline)

    internal static sbyte* StringData(std.ResourceHandle* s)
    {
        // Capacity above 15 means the +4 slot holds a heap pointer; otherwise bytes +4 to +19 are
        // the inline buffer, 15 characters plus the terminator.
        return *(uint*)((byte*)s + 24) > 15u ? (sbyte*)*(int*)((byte*)s + 4) : (sbyte*)s + 4;
    }

    /// <summary>
    /// Empty inline string: terminator at +4, size 0, capacity 15; +0 is zeroed as well.
    /// </summary>
    internal static void ConstructString(std.ResourceHandle* s)
    {
        *(int*)s = 0;
        *(byte*)((byte*)s + 4) = 0;
        *(int*)((byte*)s + 20) = 0;
        *(int*)((byte*)s + 24) = 15;
    }

    internal static void ConstructString(std.ResourceHandle* s, std.ResourceHandle* source)
    {
        // Constructed first so AssignBytes finds a valid capacity and no heap buffer to free.
        ConstructString(s);
        CopyAssignString(s, source);
    }

    internal static void DestroyString(std.ResourceHandle* s)
    {
        // Only a heap buffer is freed; the reset to the empty inline state that follows makes a
        // second DestroyString free nothing.
        if (*(uint*)((byte*)s + 24) > 15u)
        {
            delete((void*)*(int*)((byte*)s + 4));
        }
        *(byte*)((byte*)s + 4) = 0;
        *(int*)((byte*)s + 20) = 0;
        *(int*)((byte*)s + 24) = 15;
    }

    internal static void CopyAssignString(std.ResourceHandle* s, std.ResourceHandle* source)
    {
        // Self-assignment leaves the string unchanged.
        if (s != source)
        {
            AssignBytes(s, (byte*)StringData(source), *(int*)((byte*)source + 20));
        }
    }

    private static void AssignBytes(std.ResourceHandle* s, byte* bytes, int count)
    {
        // Capacity never shrinks: a shorter assignment reuses the current buffer, inline or heap.
        uint capacity = *(uint*)((byte*)s + 24);
        if ((uint)count > capacity)
        {
            // The heap buffer grows to hold count characters and the terminator.
            uint grown = (uint)count | 15u;
            // count | 15 sets the low four bits, so count 20 gives capacity 31 and a 32-byte
            // buffer; the old heap buffer is freed only after the new one exists, and its contents
            // are not carried over because every byte is overwritten below.
            byte* buffer = (byte*)@new(grown + 1);
            if (capacity > 15u)
            {
                delete((void*)*(int*)((byte*)s + 4));
            }
            *(int*)((byte*)s + 4) = (int)buffer;
            *(uint*)((byte*)s + 24) = grown;
        }
        // Read after the capacity update, so a freshly grown string writes into its new heap
        // buffer.
        byte* data = (byte*)StringData(s);
        Buffer.MemoryCopy(bytes, data, count, count);
        // The terminator lets the data also read as a C string; count 0 leaves just the
        // terminator.
        data[count] = 0;
        *(int*)((byte*)s + 20) = count;
    }

    internal static void AssignString(std.ResourceHandle* s, string text)
    {
        // The size counts UTF-8 bytes, not characters: "é" takes 2.
        byte[] bytes = System.Text.Encoding.UTF8.GetBytes(text);
        fixed (byte* p = bytes)
        {
            AssignBytes(s, p, bytes.Length);
        }
    }

    internal static string ReadString(std.ResourceHandle* s)
    {
        // Decodes exactly size bytes, so no terminator is needed here.
        return new string(StringData(s), 0, *(int*)((byte*)s + 20), System.Text.Encoding.UTF8);
    }

    /// <summary>String move: the two strings swap their contents.</summary>
    internal static void SwapStrings(std.ResourceHandle* a, std.ResourceHandle* b)
    {
        // Swaps the six ints from +4 to +24 (inline buffer or heap pointer, size and capacity), so
        // heap buffers change owner without copying; +0 is not swapped.
        for (int i = 4; i < 28; i += 4)
        {
            int held = *(int*)((byte*)a + i);
            *(int*)((byte*)a + i) = *(int*)((byte*)b + i);
            *(int*)((byte*)b + i) = held;
        }
    }

    /// <summary>String iterator += off.</summary>
    internal static void AdvanceStringIterator(std.StringIterator* iterator, int off)
    {
        *(int*)((byte*)iterator + 4) += off;
    }

    /// <summary>Ordinal comparison of two strings, negative when a sorts first.</summary>
    internal static int CompareStrings(std.ResourceHandle* a, std.ResourceHandle* b)
    {
        int sizeA = *(int*)((byte*)a + 20), sizeB = *(int*)((byte*)b + 20);
        byte* da = (byte*)StringData(a), db = (byte*)StringData(b);
        // Bytes compare as unsigned; when one string is a prefix of the other, the shorter sorts
        // first: "ab" against "abc" returns 2 − 3 = −1.
        for (int i = 0; i < sizeA && i < sizeB; i++)
        {
            if (da[i] != db[i])
            {
                return da[i] - db[i];
            }
        }
        return sizeA - sizeB;
    }

    // ---- trees: +4 head, +8 size; node +0 left, +4 parent, +8 right, +12 value

    private static bool IsNil(int node, int nil)
    {
        // nil is the byte offset of the sentinel flag inside a node; a non-zero byte marks the
        // head, which also stands for every absent child. New nodes have it 0 because NewNode
        // zeroes them.
        return *((sbyte*)node + nil) != 0;
    }

    private static int Leftmost(int node, int nil)
    {
        // node must be a real node; the walk stops at the last one whose left child is the head.
        while (!IsNil(*(int*)node, nil))
        {
            node = *(int*)node;
        }
        return node;
    }

    private static int Rightmost(int node, int nil)
    {
        // Same walk along right links.
        while (!IsNil(*(int*)(node + 8), nil))
        {
            node = *(int*)(node + 8);
        }
        return node;
    }

    /// <summary>Iterator ++: the in-order successor; the end reports and stays.</summary>
    private static void Increment(void* iterator, int nil)
    {
        // Iterators keep their node at +4.
        int node = *(int*)((byte*)iterator + 4);
        // At the end (the head) there is no successor: report and leave the iterator unchanged.
        if (IsNil(node, nil))
        {
            _invalid_parameter_noinfo();
            return;
        }
        *(int*)((byte*)iterator + 4) = Successor(node, nil);
    }

    internal static int Successor(int node, int nil)
    {
        // With a right subtree, the successor is that subtree's leftmost node.
        if (!IsNil(*(int*)(node + 8), nil))
        {
            return Leftmost(*(int*)(node + 8), nil);
        }
        int parent;
        // Otherwise climb while coming up from a right child; the first parent reached from a left
        // child follows node, and climbing past the root reaches the head, which is the end. In
        // b(a, c), from c: c is b's right child and b's parent is the head, so the head returns.
        while (!IsNil(parent = *(int*)(node + 4), nil) && node == *(int*)(parent + 8))
        {
            node = parent;
        }
        return parent;
    }

    /// <summary>Iterator --: the in-order predecessor; from the end, the rightmost node.</summary>
    private static void Decrement(void* iterator, int nil)
    {
        int node = *(int*)((byte*)iterator + 4);
        // From the end, the head's right link (+8) is the rightmost node; in an empty tree that
        // link is the head itself, so the iterator stays put.
        if (IsNil(node, nil))
        {
            node = *(int*)(node + 8);
        }
        else if (!IsNil(*(int*)node, nil))
        {
            // With a left subtree, the predecessor is that subtree's rightmost node.
            node = Rightmost(*(int*)node, nil);
        }
        else
        {
            int parent;
            // Otherwise climb while coming up from a left child; from the first node the climb
            // ends at the root, and the head becomes the result.
            while (!IsNil(parent = *(int*)(node + 4), nil) && node == *(int*)parent)
            {
                node = parent;
            }
            if (!IsNil(node, nil))
            {
                node = parent;
            }
        }
        *(int*)((byte*)iterator + 4) = node;
    }

    /// <summary>
    /// The second argument is each node layout's flag offset: 41 for one-string set nodes, 69 for
    /// two-string map nodes, 45 for these containers.
    /// </summary>
    internal static void IncrementTreeIterator(std.AaContainer.const_iterator* it) { Increment(it, 45); }
    internal static void DecrementTreeIterator(std.AaContainer.const_iterator* it) { Decrement(it, 45); }
    internal static void IncrementTreeIterator(std.AbContainer.const_iterator* it) { Increment(it, 45); }
    internal static void DecrementTreeIterator(std.AbContainer.const_iterator* it) { Decrement(it, 45); }
    internal static void IncrementTreeIterator(std.TreeBase.const_iterator* it) { Increment(it, 41); }
    internal static void IncrementTreeIterator(std.TreeMap.const_iterator* it) { Increment(it, 69); }
    internal static void IncrementTreeIterator(std.TreeMultiMap.const_iterator* it) { Increment(it, 69); }
    internal static void IncrementTreeIterator(std.TreeSet.const_iterator* it) { Increment(it, 41); }
    internal static void IncrementTreeIterator(std.TreeMultiSet.const_iterator* it) { Increment(it, 41); }
    internal static void DecrementTreeIterator(std.TreeMultiSet.const_iterator* it) { Decrement(it, 41); }

    /// <summary>A zeroed node block: links, value and flags all 0.</summary>
    internal static int NewNode(uint size)
    {
        // Only whole 4-byte words are zeroed, so the sizes passed here are multiples of 4.
        int* node = (int*)@new(size);
        for (uint i = 0; i < size / 4; i++)
        {
            node[i] = 0;
        }
        // Returning the address as int relies on the heap lying below 2^31.
        return (int)node;
    }

    /// <summary>
    /// Each head is as large as that container's nodes, so its flag byte lies inside it: 44 bytes
    /// hold the flag at 41, 72 at 69, 48 at 45, 36 at 33, 24 at 21.
    /// </summary>
    internal static std.TreeNode._Node* AllocateHeadNode(std.TreeBase* tree) { return (std.TreeNode._Node*)NewNode(44); }
    internal static std.TreeNodeBase._Node* AllocateHeadNode(std.TreeMap* tree) { return (std.TreeNodeBase._Node*)NewNode(72); }
    internal static std.CvNode._Node* AllocateHeadNode(std.AaContainer* tree) { return (std.CvNode._Node*)NewNode(48); }
    internal static std.CwTree._Node* AllocateHeadNode(std.AbContainer* tree) { return (std.CwTree._Node*)NewNode(48); }
    internal static std.JhTree._Node* AllocateHeadNode(std.GqContainer* tree) { return (std.JhTree._Node*)NewNode(48); }
    internal static std.LuNode._Node* AllocateHeadNode(std.LhContainer* tree) { return (std.LuNode._Node*)NewNode(24); }
    internal static std.TypeNameTree._Node* AllocateHeadNode(std.TypeNameMap* tree) { return (std.TypeNameTree._Node*)NewNode(48); }
    internal static std.NameVectorTree._Node* AllocateHeadNode(std.NameVectorMap* tree) { return (std.NameVectorTree._Node*)NewNode(36); }
    internal static std.NameComponentTree._Node* AllocateHeadNode(std.NameComponentMap* tree) { return (std.NameComponentTree._Node*)NewNode(24); }
    internal static void* AllocateHeadNode(std.MapContainer* tree) { return (void*)NewNode(36); }

    /// <summary>Lower bound: the first node whose key is not less than the key, else the head.</summary>
    private static int LowerBound(void* tree, int nil, Func<int, bool> keyIsLess)
    {
        int head = *(int*)((byte*)tree + 4);
        int result = head;
        // The search starts at the root (head +4); on an empty tree it returns the head at once.
        int node = *(int*)(head + 4);
        while (!IsNil(node, nil))
        {
            // When node's key is less, everything to its left is less too, so go right; otherwise
            // node is a candidate and a smaller one may lie to the left. With keys b, d, f, key c
            // returns d and key g returns the head.
            if (keyIsLess(node + 12))
            {
                node = *(int*)(node + 8);
            }
            else
            {
                result = node;
                node = *(int*)node;
            }
        }
        return result;
    }

    internal static std.TreeNode._Node* LowerBound(std.TreeBase* tree, std.ResourceHandle* key)
    {
        return (std.TreeNode._Node*)LowerBound(tree, 41, k => CompareStrings((std.ResourceHandle*)k, key) < 0);
    }

    internal static std.TreeNodeBase._Node* LowerBound(std.TreeMap* tree, std.ResourceHandle* key)
    {
        return (std.TreeNodeBase._Node*)LowerBound(tree, 69, k => CompareStrings((std.ResourceHandle*)k, key) < 0);
    }

    internal static std.TypeNameTree._Node* LowerBound(std.TypeNameMap* tree, datacomponent.ComponentType* key)
    {
        // Integer-keyed maps compare the first int of each node's value with the first int of the
        // key, as signed numbers.
        int value = *(int*)key;
        return (std.TypeNameTree._Node*)LowerBound(tree, 45, k => *(int*)k < value);
    }

    internal static std.NameVectorTree._Node* LowerBound(std.NameVectorMap* tree, npsopt.NpsOptName* key)
    {
        int value = *(int*)key;
        return (std.NameVectorTree._Node*)LowerBound(tree, 33, k => *(int*)k < value);
    }

    internal static std.NameComponentTree._Node* LowerBound(std.NameComponentMap* tree, npsopt.NpsOptName* key)
    {
        int value = *(int*)key;
        return (std.NameComponentTree._Node*)LowerBound(tree, 21, k => *(int*)k < value);
    }

    /// <summary>
    /// Links a node holding a string key into a tree by a plain binary-tree insert, keeping the
    /// head's root, leftmost and rightmost links.
    /// </summary>
    internal static void InsertNode(void* tree, int nil, int node)
    {
        int head = *(int*)((byte*)tree + 4);
        int parent = head;
        int cursor = *(int*)(head + 4);
        // left stays true for an empty tree, where parent remains the head.
        bool left = true;
        while (!IsNil(cursor, nil))
        {
            parent = cursor;
            // Only a strictly smaller key goes left, so an equal key lands to the right of the one
            // already there.
            left = CompareStrings((std.ResourceHandle*)(node + 12), (std.ResourceHandle*)(cursor + 12)) < 0;
            cursor = left ? *(int*)cursor : *(int*)(cursor + 8);
        }
        *(int*)node = head;
        *(int*)(node + 8) = head;
        *(int*)(node + 4) = parent;
        // The first node becomes root, leftmost and rightmost; its children, already set to the
        // head, mark it a leaf.
        if (parent == head)
        {
            *(int*)(head + 4) = node;
            *(int*)head = node;
            *(int*)(head + 8) = node;
        }
        else
        {
            *(int*)(parent + (left ? 0 : 8)) = node;
            // Leftmost changes only when the new node hangs left of the current leftmost, and
            // rightmost likewise. The tree is never rebalanced, so its shape follows insertion
            // order: keys inserted in ascending order form a chain of right links.
            if (left && parent == *(int*)head)
            {
                *(int*)head = node;
            }
            if (!left && parent == *(int*)(head + 8))
            {
                *(int*)(head + 8) = node;
            }
        }
        *(int*)((byte*)tree + 8) += 1;
    }

    /// <summary>Takes a node out of its tree; the caller destroys and frees it.</summary>
    internal static void UnlinkNode(void* tree, int nil, int node)
    {
        int head = *(int*)((byte*)tree + 4);
        int left = *(int*)node, right = *(int*)(node + 8);
        // With at most one child, that child (or the head, meaning none) takes node's place.
        if (IsNil(left, nil))
        {
            Transplant(head, nil, node, right);
        }
        else if (IsNil(right, nil))
        {
            Transplant(head, nil, node, left);
        }
        else
        {
            // With two children, the successor next (the leftmost of the right subtree, which has
            // no left child) takes node's place.
            int next = Leftmost(right, nil);
            // When next sits below node's right child, it is first replaced by its own right child
            // and then takes over node's right subtree.
            if (*(int*)(next + 4) != node)
            {
                Transplant(head, nil, next, *(int*)(next + 8));
                *(int*)(next + 8) = right;
                *(int*)(right + 4) = next;
            }
            // Then next takes node's place and adopts node's left subtree.
            Transplant(head, nil, node, next);
            *(int*)next = left;
            *(int*)(left + 4) = next;
        }
        // Leftmost and rightmost are found again by walking from the root; an emptied tree points
        // both back at the head. The removed node's own links are left as they were.
        int root = *(int*)(head + 4);
        *(int*)head = IsNil(root, nil) ? head : Leftmost(root, nil);
        *(int*)(head + 8) = IsNil(root, nil) ? head : Rightmost(root, nil);
        *(int*)((byte*)tree + 8) -= 1;
    }

    /// <summary>
    /// Puts replacement where node hung under its parent, or makes it the root when that parent is
    /// the head; node's own links are not touched.
    /// </summary>
    private static void Transplant(int head, int nil, int node, int replacement)
    {
        int parent = *(int*)(node + 4);
        if (parent == head)
        {
            *(int*)(head + 4) = replacement;
        }
        else
        {
            *(int*)(parent + (node == *(int*)parent ? 0 : 8)) = replacement;
        }
        // The head's parent link is left alone; only a real node gets its parent set.
        if (!IsNil(replacement, nil))
        {
            *(int*)(replacement + 4) = parent;
        }
    }

    /// <summary>Frees every node under node, destroying each value first.</summary>
    private static void FreeNodes(int node, int nil, Action<int> destroyValue)
    {
        // Recurses into right subtrees and loops down left ones, so recursion depth follows right
        // links only.
        while (!IsNil(node, nil))
        {
            FreeNodes(*(int*)(node + 8), nil, destroyValue);
            // left is read before the node is freed.
            int left = *(int*)node;
            // destroyValue receives the value's address, node + 12.
            destroyValue(node + 12);
            delete((void*)node);
            node = left;
        }
    }

    /// <summary>Erases every node of a tree, leaving it empty with its head.</summary>
    internal static void EraseAll(void* tree, int nil, Action<int> destroyValue)
    {
        int head = *(int*)((byte*)tree + 4);
        // Afterwards the head's leftmost, root and rightmost links all point at the head and the
        // size is 0, the empty state the walks above expect.
        FreeNodes(*(int*)(head + 4), nil, destroyValue);
        *(int*)head = head;
        *(int*)(head + 4) = head;
        *(int*)(head + 8) = head;
        *(int*)((byte*)tree + 8) = 0;
    }

    /// <summary>
    /// String values lie 28 bytes apart from value, e.g. at node +12 and +40 for a two-string
    /// value.
    /// </summary>
    internal static void DestroyStrings(int value, int strings)
    {
        for (int i = 0; i < strings; i++)
        {
            DestroyString((std.ResourceHandle*)(value + 28 * i));
        }
    }

    internal static void EraseAll(std.MapContainer* map)
    {
        // These map nodes carry their flag at 33, and each value is cleared by ClearPairVector.
        EraseAll(map, 33, value => ClearPairVector((std.NameVectorPair*)value));
    }

    /// <summary>
    /// Copies a subtree in preorder and returns the copy's root; an absent child returns head, so
    /// copied leaves point at the destination's head.
    /// </summary>
    private static int CloneNodes(int source, int parent, int head, int nil, uint size, int strings)
    {
        if (IsNil(source, nil))
        {
            return head;
        }
        int node = NewNode(size);
        *((sbyte*)node + nil - 1) = *((sbyte*)source + nil - 1);
        for (int i = 0; i < strings; i++)
        {
            // Each string, 28 bytes apart from +12, is constructed as its own copy of the source
            // string.
            ConstructString((std.ResourceHandle*)(node + 12 + 28 * i), (std.ResourceHandle*)(source + 12 + 28 * i));
        }
        *(int*)(node + 4) = parent;
        *(int*)node = CloneNodes(*(int*)source, node, head, nil, size, strings);
        *(int*)(node + 8) = CloneNodes(*(int*)(source + 8), node, head, nil, size, strings);
        return node;
    }

    /// <summary>Copy-assignment of a tree of strings (one per set node, two per map node).</summary>
    private static void AssignTree(void* tree, void* source, int nil, uint size, int strings)
    {
        // Self-assignment does nothing; erasing first would destroy the source.
        if (tree == source)
        {
            return;
        }
        // Each old value is destroyed before its node is freed.
        EraseAll(tree, nil, value => DestroyStrings(value, strings));
        int head = *(int*)((byte*)tree + 4);
        // Clones from the source's root, the +4 link of its head.
        int root = CloneNodes(*(int*)(*(int*)((byte*)source + 4) + 4), head, head, nil, size, strings);
        *(int*)(head + 4) = root;
        *(int*)head = IsNil(root, nil) ? head : Leftmost(root, nil);
        *(int*)(head + 8) = IsNil(root, nil) ? head : Rightmost(root, nil);
        *(int*)((byte*)tree + 8) = *(int*)((byte*)source + 8);
    }

    /// <summary>
    /// Map layout: 72-byte nodes, flag at 69, key at +12 and value at +40.
    /// </summary>
    internal static void AssignValues(std.Table1DCopy* values, std.Table1DCopy* source) { AssignTree(values, source, 69, 72, 2); }
    internal static void AssignValues(std.Table2DCopy* values, std.Table2DCopy* source) { AssignTree(values, source, 69, 72, 2); }
    internal static void AssignValues(std.Table3DCopy* values, std.Table3DCopy* source) { AssignTree(values, source, 69, 72, 2); }
    /// <summary>
    /// Set layout: 44-byte nodes, flag at 41, one string at +12.
    /// </summary>
    internal static void AssignValues(std.CopyBlock* values, std.CopyBlock* source) { AssignTree(values, source, 41, 44, 1); }

    /// <summary>Destroys a map of string pairs and frees its head.</summary>
    internal static void DestroyValueMap(std.TreeMap* values)
    {
        EraseAll(values, 69, value => DestroyStrings(value, 2));
        // The head is freed too and its slot set to 0.
        delete((void*)*(int*)((byte*)values + 4));
        *(int*)((byte*)values + 4) = 0;
    }

    internal static void DestroyTable2D(datacomponent.Table2D* table)
    {
        // A 2-D table keeps its values map at +60 and its name at +16, the offsets NpsOpt uses.
        DestroyValueMap((std.TreeMap*)((byte*)table + 60));
        DestroyString((std.ResourceHandle*)((byte*)table + 16));
    }

    // ---- vectors: +4 first, +8 last, +12 end

    internal static void ConstructFilledVector(std.NameVector* vector, uint count, npsopt.NpsOptName* value)
    {
        // Slots are filled only when ReserveVector returns true.
        if (ReserveVector(vector, count))
        {
            // Each slot is 4 bytes, so count 3 sets last 12 bytes past first.
            int* slot = (int*)*(int*)((byte*)vector + 4);
            for (uint i = 0; i < count; i++)
            {
                slot[i] = *(int*)value;
            }
            *(int*)((byte*)vector + 8) = (int)(slot + count);
        }
    }

    internal static void ConstructVectorCopy(std.NameVector* vector, std.NameVector* source)
    {
        // The source's first to last range is copied into the reserved slots and last set past the
        // copy.
        if (ReserveVector(vector, GetVectorSize(source)))
        {
            *(int*)((byte*)vector + 8) = (int)CopyIntoSlots(vector, (npsopt.NpsOptName*)*(int*)((byte*)source + 4), (npsopt.NpsOptName*)*(int*)((byte*)source + 8), (npsopt.NpsOptName*)*(int*)((byte*)vector + 4));
        }
    }

    internal static void ClearVector(std.NameVector* vector)
    {
        *(int*)((byte*)vector + 8) = *(int*)((byte*)vector + 4);
    }

    /// <summary>
    /// The vector argument plays no part; the copy goes straight to dest.
    /// </summary>
    internal static npsopt.NpsOptName* CopyIntoSlots(std.NameVector* vector, npsopt.NpsOptName* first, npsopt.NpsOptName* last, npsopt.NpsOptName* dest)
    {
        return CopyRangeToDest(first, last, dest);
    }

    internal static npsopt.NpsOptName* CopyRangeToDest(npsopt.NpsOptName* first, npsopt.NpsOptName* last, npsopt.NpsOptName* dest)
    {
        // Copies 4-byte elements and returns one past the last written: 3 elements advance dest by
        // 12 bytes, and an empty range returns dest unchanged.
        for (int* from = (int*)first; from != (int*)last; from++)
        {
            *(int*)dest = *from;
            dest = (npsopt.NpsOptName*)((byte*)dest + 4);
        }
        return dest;
    }

    internal static npsopt.NpsOptName* AllocateNames(std.NameAllocator* allocator, uint count)
    {
        // count × 4 raw bytes; @new does not zero them, and a reused block keeps its old contents.
        return (npsopt.NpsOptName*)@new(count * 4);
    }

    internal static void ThrowNameVectorTooLong()
    {
        // Raised as InvalidOperationException with the same text as ThrowSetVectorTooLong.
        throw new InvalidOperationException("vector<T> too long");
    }

    internal static datacomponent.Set** AllocateSetPointers(std.SetPointerAllocator* allocator, uint count)
    {
        return (datacomponent.Set**)@new(count * 4);
    }

    internal static void ThrowSetVectorTooLong()
    {
        throw new InvalidOperationException("vector<T> too long");
    }

    /// <summary>setf: the format flags (at +16) take flags under mask; the old flags return.</summary>
    internal static int SetFlags(std.ios_base* ios, int flags, int mask)
    {
        // Only bits in mask change: old 0x0F, flags 0x30, mask 0x30 gives (0x0F & ~0x30) | 0x30 =
        // 0x3F, and 0x0F returns.
        int old = *(int*)((byte*)ios + 16);
        *(int*)((byte*)ios + 16) = (old & ~mask) | (flags & mask);
        return old;
    }
}
