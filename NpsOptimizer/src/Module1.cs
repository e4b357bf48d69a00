/*
 * Provides low-level helpers that read and write fixed byte offsets inside 32-bit container,
 * iterator, node and data-component layouts. Iterators here are two 32-bit words: the owning
 * container at offset 0 and the current node or element at offset 4, so the init, reset, make and
 * checked-comparison helpers all work on those two slots. Checked comparisons call
 * _invalid_parameter_noinfo when the container word is zero or differs between operands, and
 * subrange accessors do so when begin lies past end. String element ranges step 28 bytes at a time
 * for destroy, fill and swap-based backward moves. Set and table copies move raw int fields, then
 * hand a trailing block to AssignValues.
 */
using System.Runtime.InteropServices;

internal partial class Module1
{
    /// <summary>
    /// Returns the same fixed bound for every container; self is never read.
    /// </summary>
    internal static unsafe uint GetMaxSize(std.AbContainer* self)
    {
        return 134217727U;
    }

    internal static unsafe std.CwTree._Node** GetHeadLink(std.AbContainer* self)
    {
        // The container keeps its head node pointer at offset 4; casting that pointer directly
        // gives the address of the head's first link slot, offset 0.
        return (std.CwTree._Node**)*(int*)((nint)self + 4);
    }

    internal static unsafe std.CwTree._Node** GetTailLink(std.AbContainer* self)
    {
        // Adds 4 to the head node address, yielding the head's second link slot instead of its
        // first.
        return (std.CwTree._Node**)(*(int*)((nint)self + 4) + 4);
    }

    /// <summary>
    /// Advances the iterator in place by _Off through AdvanceStringIterator and returns the same
    /// pointer, so calls can be chained.
    /// </summary>
    internal static unsafe std.StringIterator* ConstructAtOffset(std.StringIterator* self, int _Off)
    {
        AdvanceStringIterator(self, _Off);
        return self;
    }

    /// <summary>
    /// Clears both words, leaving an iterator with no container and no node; any checked comparison
    /// on it reports an invalid parameter because its container word is zero.
    /// </summary>
    internal static unsafe std.AaContainer.const_iterator* ResetIterator(std.AaContainer.const_iterator* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        return self;
    }

    /// <summary>
    /// Writes the node at offset 4 first, then checks _Plist; a null list is reported through
    /// _invalid_parameter_noinfo, after which offset 0 receives _Plist whatever its value.
    /// </summary>
    internal static unsafe std.AaContainer.const_iterator* InitIterator(
        std.AaContainer.const_iterator* self,
        std.CvNode._Node* _Pnode,
        std.AaContainer* _Plist
    )
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = (int)_Pnode;
        if (_Plist == null)
        {
            _invalid_parameter_noinfo();
        }
        *(int*)self = (int)_Plist;
        return self;
    }

    /// <summary>
    /// Increments in place through IncrementTreeIterator and returns self for chaining.
    /// </summary>
    internal static unsafe std.AaContainer.const_iterator* AdvanceConstIterator(std.AaContainer.const_iterator* self)
    {
        IncrementTreeIterator(self);
        return self;
    }

    /// <summary>
    /// Steps back in place through DecrementTreeIterator and returns self.
    /// </summary>
    internal static unsafe std.AaContainer.const_iterator* DecrementConstIterator(std.AaContainer.const_iterator* self)
    {
        DecrementTreeIterator(self);
        return self;
    }

    /// <summary>
    /// Same two-word reset as ResetIterator, applied to the node-list iterator type.
    /// </summary>
    internal static unsafe std.AbContainer.const_iterator* ResetNodeListIterator(std.AbContainer.const_iterator* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        return self;
    }

    /// <summary>
    /// Mirrors InitIterator: node at offset 4, list at offset 0, with a null list reported through
    /// _invalid_parameter_noinfo before it is stored.
    /// </summary>
    internal static unsafe std.AbContainer.const_iterator* InitNodeListIterator(
        std.AbContainer.const_iterator* self,
        std.CwTree._Node* _Pnode,
        std.AbContainer* _Plist
    )
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = (int)_Pnode;
        if (_Plist == null)
        {
            _invalid_parameter_noinfo();
        }
        *(int*)self = (int)_Plist;
        return self;
    }

    /// <summary>
    /// Increments through the same IncrementTreeIterator used for tree iterators, then returns
    /// self.
    /// </summary>
    internal static unsafe std.AbContainer.const_iterator* AdvanceNodeListIterator(std.AbContainer.const_iterator* self)
    {
        IncrementTreeIterator(self);
        return self;
    }

    internal static unsafe std.AbContainer.const_iterator* DecrementNodeListIterator(std.AbContainer.const_iterator* self)
    {
        DecrementTreeIterator(self);
        return self;
    }

    /// <summary>
    /// Gives the element count between two iterators of the same container; both container words
    /// must be equal and non-zero, otherwise an invalid parameter is reported before the
    /// subtraction.
    /// </summary>
    internal static unsafe int ComputeIteratorDistance(std.VectorBase* self, std.VectorBase* _Right)
    {
        int container = *(int*)self;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }

        // Element pointers differ by whole 28-byte string elements. Example: self at 1056 and
        // _Right at 1000 give 56 / 28 = 2; swapped, -56 / 28 = -2, because integer division
        // truncates toward zero.
        return (*(int*)((nint)self + 4) - *(int*)((nint)_Right + 4)) / 28;
    }

    /// <summary>
    /// Only the first word is cleared; any further fields of the state keep their values.
    /// </summary>
    internal static unsafe std.MapState* ResetMapState(std.MapState* self)
    {
        *(int*)self = 0;
        return self;
    }

    internal static unsafe std.SetState* ResetSetState(std.SetState* self)
    {
        *(int*)self = 0;
        return self;
    }

    /// <summary>
    /// Nothing is stored; the allocator argument is ignored and self comes back unchanged.
    /// </summary>
    internal static unsafe std.TreeAllocator* ConstructTreeAllocator(std.TreeAllocator* self, std.AllocatorRef _Parg)
    {
        return self;
    }

    /// <summary>
    /// The node value starts 12 bytes into the node; only the string held there is destroyed, the
    /// node memory itself stays allocated and self is not read.
    /// </summary>
    internal static unsafe void DestroyNodeValue(std.TreeOwner* self, std.TreeNode._Node* _Ptr)
    {
        DestroyString((std.ResourceHandle*)((nint)_Ptr + 12));
    }

    /// <summary>
    /// Converts by clearing: both words are zeroed through ResetTreeConstIterator, so whatever
    /// position the iterator had is lost.
    /// </summary>
    internal static unsafe std.TreeBase.iterator* ConvertTreeIterator(std.TreeBase.iterator* self)
    {
        ResetTreeConstIterator((std.TreeBase.const_iterator*)self);
        return self;
    }

    /// <summary>
    /// Same order as InitIterator: node first, then the null check on _Plist, then the container
    /// word.
    /// </summary>
    internal static unsafe std.TreeBase.const_iterator* InitTreeConstIterator(
        std.TreeBase.const_iterator* self,
        std.TreeNode._Node* _Pnode,
        std.TreeBase* _Plist
    )
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = (int)_Pnode;
        if (_Plist == null)
        {
            _invalid_parameter_noinfo();
        }
        *(int*)self = (int)_Plist;
        return self;
    }

    /// <summary>
    /// Reads the node word at offset 4 without checking the container word.
    /// </summary>
    internal static unsafe std.TreeNode._Node* GetIteratorNode(std.TreeBase.const_iterator* self)
    {
        return (std.TreeNode._Node*)*(int*)((nint)self + 4);
    }

    internal static unsafe uint GetMaxSize(std.AllocTag* self)
    {
        return 134217727U;
    }

    /// <summary>
    /// Frees the node with delete; the count argument is not read, so one call releases the single
    /// block at _Ptr whatever count is passed.
    /// </summary>
    internal static unsafe void DeallocateListNode(std.CvNodeDeallocator* self, std.CvNode._Node* _Ptr, uint __unnamed001)
    {
        delete((void*)_Ptr);
    }

    internal static unsafe uint GetMaxSize(std.NodeBase* self)
    {
        return 134217727U;
    }

    /// <summary>
    /// Same single-block delete as DeallocateListNode, for the other node type; the count is not
    /// read.
    /// </summary>
    internal static unsafe void DeallocateListLinkNode(std.CwNodeDeallocator* self, std.CwTree._Node* _Ptr, uint __unnamed001)
    {
        delete((void*)_Ptr);
    }

    internal static unsafe std.ListState* ResetListState(std.ListState* self)
    {
        *(int*)self = 0;
        return self;
    }

    /// <summary>
    /// Delegates to ResetTreeConstIterator, zeroing both words, and returns self.
    /// </summary>
    internal static unsafe std.TreeBase.const_iterator* ClearTreeConstIterator(std.TreeBase.const_iterator* self)
    {
        ResetTreeConstIterator(self);
        return self;
    }

    /// <summary>
    /// Nothing is stored; tag is ignored and self is returned as is.
    /// </summary>
    internal static unsafe std.DequeAllocator* ConstructDequeAllocator(std.DequeAllocator* self, std.EmptyTag* tag)
    {
        return self;
    }

    /// <summary>
    /// Does nothing; a node link is a bare pointer, so there is nothing to destroy.
    /// </summary>
    internal static unsafe void NoopDestroyNodeLink(std.TreeNode._Node** _Ptr) { }

    /// <summary>
    /// Destroys each 28-byte string element in [_First, _Last). _Last must be reachable from _First
    /// in whole 28-byte steps, since the loop stops only on exact equality; an empty range destroys
    /// nothing and _Al is not read.
    /// </summary>
    internal static unsafe void DestroyRange(std.ResourceHandle* _First, std.ResourceHandle* _Last, std.EmptyTag* _Al)
    {
        var ptr = _First;
        if (_First != _Last)
        {
            do
            {
                DestroyString(ptr);
                ptr = (std.ResourceHandle*)((nint)ptr + 28);
            } while (ptr != _Last);
        }
    }

    /// <summary>
    /// Copy-assigns *_Val into each element of [_First, _Last), stepping 28 bytes; an empty range
    /// writes nothing, and the same exact-step rule as DestroyRange applies.
    /// </summary>
    internal static unsafe void FillRange(std.ResourceHandle* _First, std.ResourceHandle* _Last, std.ResourceHandle* _Val)
    {
        var ptr = _First;
        if (_First != _Last)
        {
            do
            {
                CopyAssignString(ptr, _Val);
                ptr = (std.ResourceHandle*)((nint)ptr + 28);
            } while (ptr != _Last);
        }
    }

    /// <summary>
    /// Moves [_First, _Last) so that it ends at _Dest, working from the back so a destination
    /// overlapping above the source is filled before those source slots are reused. Elements are
    /// exchanged with SwapStrings rather than copied, so the source slots end up holding the
    /// destination's former strings.
    /// </summary>
    internal static unsafe std.ResourceHandle* MoveBackwardRange(std.ResourceHandle* _First, std.ResourceHandle* _Last, std.ResourceHandle* _Dest)
    {
        std.ResourceHandle* result;
        std.ResourceHandle* current;
        int offset;

        // The result is the start of the destination range: _Dest minus the range length in whole
        // elements. Example: _First=100, _Last=184, _Dest=300 gives (84 / 28) * 28 = 84, so result
        // = 216.
        result = (std.ResourceHandle*)((nint)_Dest - ((nint)_Last - (nint)_First) / 28 * 28);
        current = _Last;
        if (_First != _Last)
        {
            // Fixed distance from each source element to its target. Continuing the example,
            // offset = 116, and current takes 156, 128, 100, swapped with 272, 244, 216
            // respectively.
            offset = (int)((nint)_Dest - (nint)_Last);
            do
            {
                current = (std.ResourceHandle*)((nint)current - 28);
                SwapStrings((std.ResourceHandle*)(offset + (nint)current), current);
            } while (current != _First);
        }
        return result;
    }

    /// <summary>
    /// Exchanges the two bytes through a temporary; passing the same address twice leaves the byte
    /// unchanged.
    /// </summary>
    internal static unsafe void SwapBytes(sbyte* _Left, sbyte* _Right)
    {
        var result = *_Left;
        *_Left = *_Right;
        *_Right = result;
    }

    /// <summary>
    /// Nothing is stored; tag is ignored and self is returned unchanged.
    /// </summary>
    internal static unsafe std.TreeOwner* ConstructTreeOwner(std.TreeOwner* self, std.EmptyTag* tag)
    {
        return self;
    }

    /// <summary>
    /// Copies the link only when the destination slot exists; with a null _Ptr, _Val is never read.
    /// </summary>
    internal static unsafe void AssignNodeLink(std.TreeNode._Node** _Ptr, std.TreeNode._Node** _Val)
    {
        if (_Ptr != null)
        {
            *(int*)_Ptr = *(int*)_Val;
        }
    }

    /// <summary>
    /// Same as DestroyNodeValue without the owner argument: the string at byte 12 is destroyed and
    /// the node is not freed.
    /// </summary>
    internal static unsafe void DestroyNodeValueAt(std.TreeNode._Node* _Ptr)
    {
        DestroyString((std.ResourceHandle*)((nint)_Ptr + 12));
    }

    /// <summary>
    /// Destroys the value at byte 12, then frees the node only when bit 0 of flags is set, so a
    /// clear bit gives in-place destruction. The original address is returned either way and must
    /// not be dereferenced after a freeing call.
    /// </summary>
    internal static unsafe void* DestroyAndFreeNode(std.TreeNode._Node* self, uint flags)
    {
        DestroyString((std.ResourceHandle*)((nint)self + 12));
        if ((flags & 1U) != 0)
        {
            delete((void*)self);
        }
        return self;
    }

    /// <summary>
    /// Destroys only the string at byte 12; the node memory stays allocated.
    /// </summary>
    internal static unsafe void DestroyNodeValueOnly(std.TreeNode._Node* self)
    {
        DestroyString((std.ResourceHandle*)((nint)self + 12));
    }

    /// <summary>
    /// Returns the character pointer held at offset 4 of the string iterator, with no container or
    /// range check.
    /// </summary>
    internal static unsafe sbyte* GetStringIteratorData(std.StringIterator* _It)
    {
        return (sbyte*)*(int*)((nint)_It + 4);
    }

    /// <summary>
    /// Returns self untouched; first and last are never read, so the tag type alone carries the
    /// result.
    /// </summary>
    internal static unsafe std.random_access_iterator_tag* SelectRandomAccessTag(
        std.random_access_iterator_tag* self,
        std.StringIterator* first,
        std.StringIterator* last
    )
    {
        return self;
    }

    /// <summary>
    /// Returns a default tag; the iterator argument is not inspected.
    /// </summary>
    internal static unsafe std._Range_checked_iterator_tag MakeRangeCheckedTag(std.StringIterator* iterator)
    {
        std._Range_checked_iterator_tag tag = default;

        return tag;
    }

    /// <summary>
    /// Returns a default tag; neither pointer argument is read.
    /// </summary>
    internal static unsafe std._Nonscalar_ptr_iterator_tag MakeNonscalarPtrTag(std.ResourceHandle** first, std.ResourceHandle** last)
    {
        std._Nonscalar_ptr_iterator_tag tag = default;

        return tag;
    }

    /// <summary>
    /// Same loop as DestroyRange, but advances _First itself instead of a copy; _Al and the tag
    /// parameter are not read.
    /// </summary>
    internal static unsafe void DestroyRangeNonscalar(
        std.ResourceHandle* _First,
        std.ResourceHandle* _Last,
        std.EmptyTag* _Al,
        std._Nonscalar_ptr_iterator_tag __unnamed003
    )
    {
        if (_First != _Last)
        {
            do
            {
                DestroyString(_First);
                _First = (std.ResourceHandle*)((nint)_First + 28);
            } while (_First != _Last);
        }
    }

    /// <summary>
    /// Dereferences the slot and returns the element pointer stored in it.
    /// </summary>
    internal static unsafe std.ResourceHandle* GetElementPointer(std.ResourceHandle** _It)
    {
        return (std.ResourceHandle*)*(int*)_It;
    }

    /// <summary>
    /// Same as FillRange, advancing _First directly; an empty range writes nothing.
    /// </summary>
    internal static unsafe void FillRangeWithValue(std.ResourceHandle* _First, std.ResourceHandle* _Last, std.ResourceHandle* _Val)
    {
        if (_First != _Last)
        {
            do
            {
                CopyAssignString(_First, _Val);
                _First = (std.ResourceHandle*)((nint)_First + 28);
            } while (_First != _Last);
        }
    }

    /// <summary>
    /// Returns self untouched; neither range pointer is read.
    /// </summary>
    internal static unsafe std.random_access_iterator_tag* SelectRandomAccessTagPtr(
        std.random_access_iterator_tag* self,
        std.ResourceHandle** first,
        std.ResourceHandle** last
    )
    {
        return self;
    }

    /// <summary>
    /// Returns a default tag without reading the iterator.
    /// </summary>
    internal static unsafe std._Swap_move_tag MakeSwapMoveTag(std.ResourceHandle** iterator)
    {
        std._Swap_move_tag tag = default;

        return tag;
    }

    /// <summary>
    /// Same arithmetic and swap loop as MoveBackwardRange; the three tag parameters are not read,
    /// and an empty range returns _Dest itself.
    /// </summary>
    internal static unsafe std.ResourceHandle* MoveBackwardRangeTagged(
        std.ResourceHandle* _First,
        std.ResourceHandle* _Last,
        std.ResourceHandle* _Dest,
        std.random_access_iterator_tag __unnamed003,
        std._Swap_move_tag _Move_cat,
        std._Range_checked_iterator_tag __unnamed005
    )
    {
        std.ResourceHandle* result;
        std.ResourceHandle* current;
        int offset;

        result = (std.ResourceHandle*)((nint)_Dest - ((nint)_Last - (nint)_First) / 28 * 28);
        current = _Last;
        if (_First != _Last)
        {
            // Distance from each source element to its target, computed once so the loop only
            // needs to step current.
            offset = (int)((nint)_Dest - (nint)_Last);
            do
            {
                current = (std.ResourceHandle*)((nint)current - 28);
                SwapStrings((std.ResourceHandle*)(offset + (nint)current), current);
            } while (current != _First);
        }

        return result;
    }

    /// <summary>
    /// Constructs one string element at _Ptr from _Val, with self unused.
    /// </summary>
    internal static unsafe void ConstructElementGuarded(std.EmptyTag* self, std.ResourceHandle* _Ptr, std.ResourceHandle* _Val)
    {
        var flag = false;
        // The flag records that construction finished. If ConstructString throws, the finally block releases
        // the storage through the two-argument delete.
        try
        {
            // A null _Ptr skips construction but still sets flag, so the finally block frees
            // nothing in that case.
            if (_Ptr != null)
            {
                ConstructString(_Ptr, _Val);
            }

            flag = true;
        }
        finally
        {
            if (!flag)
            {
                delete(_Ptr, _Ptr);
            }
        }
    }

    /// <summary>
    /// Destroys the string in place without freeing its storage; self is not read.
    /// </summary>
    internal static unsafe void DestroyElementAt(std.EmptyTag* self, std.ResourceHandle* _Ptr)
    {
        DestroyString(_Ptr);
    }

    /// <summary>
    /// Same read as GetStringIteratorData; the tag parameter is not read.
    /// </summary>
    internal static unsafe sbyte* GetStringIteratorDataTagged(std.StringIterator* _It, std._Different_checked_iterator_base_type_tag __unnamed001)
    {
        return (sbyte*)*(int*)((nint)_It + 4);
    }

    /// <summary>
    /// Reads the element pointer at offset 4 of the vector iterator, without the container check
    /// that ComputeIteratorDistance performs.
    /// </summary>
    internal static unsafe std.ResourceHandle* GetVectorBasePointer(std.VectorBase* _It)
    {
        return (std.ResourceHandle*)*(int*)((nint)_It + 4);
    }

    /// <summary>
    /// Returns a default tag; neither argument is read.
    /// </summary>
    internal static unsafe std._Nonscalar_ptr_iterator_tag MakeNonscalarPtrTagVector(std.VectorBase* iterator, std.ResourceHandle** pointer)
    {
        std._Nonscalar_ptr_iterator_tag tag = default;

        return tag;
    }

    /// <summary>
    /// Same dereference as GetElementPointer; the tag parameter is not read.
    /// </summary>
    internal static unsafe std.ResourceHandle* GetElementPointerUnchecked(
        std.ResourceHandle** _It,
        std._Unchanged_checked_iterator_base_type_tag __unnamed001
    )
    {
        return (std.ResourceHandle*)*(int*)_It;
    }

    /// <summary>
    /// Moves backward by stepping _Last and _Dest together one 28-byte element at a time and
    /// swapping each pair. The returned _Dest is the first destination element; for an empty range
    /// it is the unchanged input, matching what MoveBackwardRange computes arithmetically.
    /// </summary>
    internal static unsafe std.ResourceHandle* MoveBackwardRangeForward(
        std.ResourceHandle* _First,
        std.ResourceHandle* _Last,
        std.ResourceHandle* _Dest,
        std.forward_iterator_tag __unnamed003,
        std._Swap_move_tag __unnamed004,
        std._Range_checked_iterator_tag __unnamed005
    )
    {
        if (_First != _Last)
        {
            do
            {
                _Last = (std.ResourceHandle*)((nint)_Last - 28);
                _Dest = (std.ResourceHandle*)((nint)_Dest - 28);
                SwapStrings(_Dest, _Last);
            } while (_Last != _First);
        }

        return _Dest;
    }

    /// <summary>
    /// Behaves like ConstructElementGuarded without the allocator pointer; flag stays false only
    /// when ConstructString does not return normally.
    /// </summary>
    internal static unsafe void ConstructElementGuardedNoAlloc(std.ResourceHandle* _Ptr, std.ResourceHandle* _Val)
    {
        var flag = false;
        try
        {
            if (_Ptr != null)
            {
                ConstructString(_Ptr, _Val);
            }

            flag = true;
        }
        finally
        {
            if (!flag)
            {
                delete(_Ptr, _Ptr);
            }
        }
    }

    /// <summary>
    /// Destroys the string at _Ptr in place; the storage is not freed.
    /// </summary>
    internal static unsafe void DestroyElementValue(std.ResourceHandle* _Ptr)
    {
        DestroyString(_Ptr);
    }

    /// <summary>
    /// Same bit-0 contract as DestroyAndFreeNode, applied to a single string element without a node
    /// header.
    /// </summary>
    internal static unsafe void* DestroyAndFreeElement(std.ResourceHandle* self, uint flags)
    {
        DestroyString(self);
        if ((flags & 1U) != 0)
        {
            delete((void*)self);
        }
        return self;
    }

    /// <summary>
    /// Reads the character pointer at offset 4, like GetStringIteratorData.
    /// </summary>
    internal static unsafe sbyte* GetStringIteratorPointer(std.StringIterator* self)
    {
        return (sbyte*)*(int*)((nint)self + 4);
    }

    /// <summary>
    /// Same offset-4 read as GetVectorBasePointer; the tag parameter is not read.
    /// </summary>
    internal static unsafe std.ResourceHandle* GetVectorBasePointerTagged(
        std.VectorBase* _It,
        std._Different_checked_iterator_base_type_tag __unnamed001
    )
    {
        return (std.ResourceHandle*)*(int*)((nint)_It + 4);
    }

    /// <summary>
    /// The move is a swap, so _Right ends up holding _Left's former string.
    /// </summary>
    internal static unsafe void MoveElementValue(std.ResourceHandle* _Left, std.ResourceHandle* _Right)
    {
        SwapStrings(_Left, _Right);
    }

    /// <summary>
    /// Reads the element pointer at offset 4 without any check.
    /// </summary>
    internal static unsafe std.ResourceHandle* GetVectorDataPointer(std.VectorBase* self)
    {
        return (std.ResourceHandle*)*(int*)((nint)self + 4);
    }

    /// <summary>
    /// Reads the byte at offset 8 as a boolean, any non-zero value counting as set; MarshalAs U1
    /// gives the return a one-byte native form.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsDataComponentFlagSet(datacomponent.DataComponent* self)
    {
        return *(byte*)((nint)self + 8) != 0;
    }

    /// <summary>
    /// Does nothing; self is not read.
    /// </summary>
    internal static unsafe void NoopSetCleanup(datacomponent.Set* self) { }

    /// <summary>
    /// Writes 1 at offset 8, the same offset IsDataComponentFlagSet reads on a DataComponent.
    /// </summary>
    internal static unsafe void MarkSetDirty(datacomponent.Set* self)
    {
        *(sbyte*)((nint)self + 8) = 1;
    }

    /// <summary>
    /// Reads the 32-bit count at offset 44 without validation.
    /// </summary>
    internal static unsafe int GetSetSize(datacomponent.Set* self)
    {
        return *(int*)((nint)self + 44);
    }

    /// <summary>
    /// Returns the pointer at offset 52; CopyTable2DFrom overwrites this slot, so after a copy both
    /// tables hold the same pointer value.
    /// </summary>
    internal static unsafe datacomponent.Set* GetTable2DFirstSet(datacomponent.Table2D* self)
    {
        return (datacomponent.Set*)*(int*)((nint)self + 52);
    }

    /// <summary>
    /// Returns the pointer at offset 56, which CopyTable2DFrom also copies by value.
    /// </summary>
    internal static unsafe datacomponent.Set* GetTable2DSecondSet(datacomponent.Table2D* self)
    {
        return (datacomponent.Set*)*(int*)((nint)self + 56);
    }

    /// <summary>
    /// Writes 1 at offset 8, while IsSetOnSetFlagSet reads offset 48, so the two touch different
    /// bytes.
    /// </summary>
    internal static unsafe void MarkSetOnSetDirty(datacomponent.SetOnSet* self)
    {
        *(sbyte*)((nint)self + 8) = 1;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsSetOnSetFlagSet(datacomponent.SetOnSet* self)
    {
        // Any non-zero byte at offset 48 counts as set.
        return *(byte*)((nint)self + 48) != 0;
    }

    /// <summary>
    /// Writes nothing; os and terminator are ignored.
    /// </summary>
    internal static unsafe void WriteSetOnSetTerminator(datacomponent.SetOnSet* self, std.TextWriter* os, sbyte terminator) { }

    /// <summary>
    /// The value holder starts at byte 12; only its string at holder offset 4, byte 16 of the
    /// component, is destroyed, and the leading int is left alone.
    /// </summary>
    internal static unsafe void DestroyDataComponentSet(datacomponent.DataComponent* self)
    {
        var ptr = (std.ValueHolder*)((nint)self + 12);
        DestroyString((std.ResourceHandle*)((nint)ptr + 4));
    }

    /// <summary>
    /// A holder is an int at offset 0 followed by a string at offset 4; only the string is
    /// destroyed.
    /// </summary>
    internal static unsafe void DestroyValueHolder(std.ValueHolder* self)
    {
        DestroyString((std.ResourceHandle*)((nint)self + 4));
    }

    /// <summary>
    /// Copies the int word, then copy-assigns the string, and returns self so assignments can
    /// chain.
    /// </summary>
    internal static unsafe std.ValueHolder* CopyValueHolder(std.ValueHolder* self, std.ValueHolder* source)
    {
        *(int*)self = *(int*)source;
        CopyAssignString((std.ResourceHandle*)((nint)self + 4), (std.ResourceHandle*)((nint)source + 4));
        return self;
    }

    /// <summary>
    /// Copies the ints at offsets 52, 56 and 60 and hands the block at 64 to AssignValues; bytes
    /// below 52, including the flag bytes at 8 and 48, keep their own values.
    /// </summary>
    internal static unsafe datacomponent.SetOnSet* CopySetOnSetFrom(datacomponent.SetOnSet* self, datacomponent.SetOnSet* fromSOS)
    {
        // Self-assignment is skipped, so AssignValues never copies a block onto itself.
        if (self != fromSOS)
        {
            *(int*)((nint)self + 52) = *(int*)((nint)fromSOS + 52);
            *(int*)((nint)self + 56) = *(int*)((nint)fromSOS + 56);
            *(int*)((nint)self + 60) = *(int*)((nint)fromSOS + 60);
            AssignValues((std.CopyBlock*)((nint)self + 64), (std.CopyBlock*)((nint)fromSOS + 64));
        }

        return self;
    }

    /// <summary>
    /// Copies the ints at 44 and 48, then the block at 52 through AssignValues; bytes below 44 are
    /// untouched and copying onto itself does nothing.
    /// </summary>
    internal static unsafe datacomponent.Table1D* CopyTable1DFrom(datacomponent.Table1D* self, datacomponent.Table1D* fromTab)
    {
        if (self != fromTab)
        {
            *(int*)((nint)self + 44) = *(int*)((nint)fromTab + 44);
            *(int*)((nint)self + 48) = *(int*)((nint)fromTab + 48);
            AssignValues((std.Table1DCopy*)((nint)self + 52), (std.Table1DCopy*)((nint)fromTab + 52));
        }

        return self;
    }

    /// <summary>
    /// Copies the ints at 44 through 56, including the two set pointers at 52 and 56, which are
    /// copied as pointer values and not duplicated; the block at 60 goes through AssignValues.
    /// </summary>
    internal static unsafe datacomponent.Table2D* CopyTable2DFrom(datacomponent.Table2D* self, datacomponent.Table2D* fromTab)
    {
        if (self != fromTab)
        {
            *(int*)((nint)self + 44) = *(int*)((nint)fromTab + 44);
            *(int*)((nint)self + 48) = *(int*)((nint)fromTab + 48);
            *(int*)((nint)self + 52) = *(int*)((nint)fromTab + 52);
            *(int*)((nint)self + 56) = *(int*)((nint)fromTab + 56);
            AssignValues((std.Table2DCopy*)((nint)self + 60), (std.Table2DCopy*)((nint)fromTab + 60));
        }

        return self;
    }

    /// <summary>
    /// Copies six ints, offsets 44 through 64, then the block at 68; as in the other table copies,
    /// copying onto itself returns at once.
    /// </summary>
    internal static unsafe datacomponent.Table3D* CopyTable3DFrom(datacomponent.Table3D* self, datacomponent.Table3D* fromTab)
    {
        if (self != fromTab)
        {
            *(int*)((nint)self + 44) = *(int*)((nint)fromTab + 44);
            *(int*)((nint)self + 48) = *(int*)((nint)fromTab + 48);
            *(int*)((nint)self + 52) = *(int*)((nint)fromTab + 52);
            *(int*)((nint)self + 56) = *(int*)((nint)fromTab + 56);
            *(int*)((nint)self + 60) = *(int*)((nint)fromTab + 60);
            *(int*)((nint)self + 64) = *(int*)((nint)fromTab + 64);
            AssignValues((std.Table3DCopy*)((nint)self + 68), (std.Table3DCopy*)((nint)fromTab + 68));
        }

        return self;
    }

    /// <summary>
    /// Runs DestroyTable2D, then frees the memory only when bit 0 of flags is set; the address is
    /// returned either way.
    /// </summary>
    internal static unsafe void* DestroyAndFreeTable2D(datacomponent.Table2D* self, uint flags)
    {
        DestroyTable2D(self);
        if ((flags & 1U) != 0)
        {
            delete((void*)self);
        }

        return self;
    }

    /// <summary>
    /// Zeroes the leading int and default-constructs the string, leaving the holder in the state
    /// DestroyValueHolder expects to tear down.
    /// </summary>
    internal static unsafe std.ValueHolder* InitValueHolder(std.ValueHolder* self)
    {
        *(int*)self = 0;
        ConstructString((std.ResourceHandle*)((nint)self + 4));
        return self;
    }

    internal static unsafe std.TreeBase.iterator* ResetTreeIterator(std.TreeBase.iterator* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        return self;
    }

    /// <summary>
    /// Builds an iterator over self positioned on the head node stored at offset 4; the node word
    /// is written before the container word and no null check is made.
    /// </summary>
    internal static unsafe std.TreeMap.iterator* MakeTreeMapIterator(std.TreeMap* self, std.TreeMap.iterator* result)
    {
        *(int*)((nint)result + 4) = *(int*)((nint)self + 4);
        *(int*)result = (int)self;
        return result;
    }

    /// <summary>
    /// Same construction as MakeTreeMapIterator: container self, node from offset 4.
    /// </summary>
    internal static unsafe std.TreeSet.iterator* MakeTreeSetIterator(std.TreeSet* self, std.TreeSet.iterator* result)
    {
        *(int*)((nint)result + 4) = *(int*)((nint)self + 4);
        *(int*)result = (int)self;
        return result;
    }

    /// <summary>
    /// Same construction as MakeTreeMapIterator for the multiset type.
    /// </summary>
    internal static unsafe std.TreeMultiSet.iterator* MakeTreeMultiSetIterator(std.TreeMultiSet* self, std.TreeMultiSet.iterator* result)
    {
        *(int*)((nint)result + 4) = *(int*)((nint)self + 4);
        *(int*)result = (int)self;
        return result;
    }

    /// <summary>
    /// Same construction as MakeTreeMapIterator for the multimap type.
    /// </summary>
    internal static unsafe std.TreeMultiMap.iterator* MakeTreeMultiMapIterator(std.TreeMultiMap* self, std.TreeMultiMap.iterator* result)
    {
        *(int*)((nint)result + 4) = *(int*)((nint)self + 4);
        *(int*)result = (int)self;
        return result;
    }

    internal static unsafe std.TreeMap.iterator* ResetTreeMapIterator(std.TreeMap.iterator* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        return self;
    }

    /// <summary>
    /// Casts to the const iterator type and increments in place; returns self.
    /// </summary>
    internal static unsafe std.TreeMap.iterator* AdvanceTreeMapIterator(std.TreeMap.iterator* self)
    {
        IncrementTreeIterator((std.TreeMap.const_iterator*)self);
        return self;
    }

    /// <summary>
    /// Reports inequality of the node words after requiring a shared non-zero container, so two
    /// reset iterators trigger _invalid_parameter_noinfo before any comparison.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsTreeMapIteratorNotEqual(std.TreeMap.const_iterator* self, std.TreeMap.const_iterator* _Right)
    {
        int container = *(int*)self;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }

        return *(int*)((nint)self + 4) != *(int*)((nint)_Right + 4);
    }

    internal static unsafe std.TreeMultiMap.iterator* ResetTreeMultiMapIterator(std.TreeMultiMap.iterator* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        return self;
    }

    /// <summary>
    /// Casts to the const iterator type and increments in place.
    /// </summary>
    internal static unsafe std.TreeMultiMap.iterator* AdvanceTreeMultiMapIterator(std.TreeMultiMap.iterator* self)
    {
        IncrementTreeIterator((std.TreeMultiMap.const_iterator*)self);
        return self;
    }

    /// <summary>
    /// Same checked inequality as IsTreeMapIteratorNotEqual for the multimap iterator.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsTreeMultiMapIteratorNotEqual(std.TreeMultiMap.const_iterator* self, std.TreeMultiMap.const_iterator* _Right)
    {
        int container = *(int*)self;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }

        return *(int*)((nint)self + 4) != *(int*)((nint)_Right + 4);
    }

    /// <summary>
    /// Zeroes the three pointer words at offsets 4, 8 and 12; offset 0 is not touched.
    /// </summary>
    internal static unsafe std.SubrangeOwner* InitSubrangeOwner(std.SubrangeOwner* self)
    {
        *(int*)((nint)self + 4) = 0;
        *(int*)((nint)self + 8) = 0;
        *(int*)((nint)self + 12) = 0;
        return self;
    }

    /// <summary>
    /// Frees the buffer at offset 4 when it is non-zero, then zeroes all three words, so a second
    /// call frees nothing.
    /// </summary>
    internal static unsafe void ClearSubrangeOwner(std.SubrangeOwner* self)
    {
        var buffer = *(uint*)((nint)self + 4);
        if (buffer != 0)
        {
            delete(buffer);
        }

        *(int*)((nint)self + 4) = 0;
        *(int*)((nint)self + 8) = 0;
        *(int*)((nint)self + 12) = 0;
    }

    /// <summary>
    /// Positions a range at the start pointer from offset 4 after checking, with an unsigned
    /// comparison, that it is not past the end pointer at offset 8. Example: start 16 and end 64
    /// pass; start 64 and end 16 report an invalid parameter.
    /// </summary>
    internal static unsafe std.TreeMapRange* GetSubrangeFromStart(std.SubrangeOwner* self, std.TreeMapRange* result)
    {
        var node = (std.TreeMap.iterator*)(*(int*)((nint)self + 4));
        *(int*)result = 0;
        if ((uint)node > *(uint*)((nint)self + 8))
        {
            _invalid_parameter_noinfo();
        }

        *(int*)result = (int)self;
        *(int*)((nint)result + 4) = (int)node;
        return result;
    }

    /// <summary>
    /// Same bounds check as GetSubrangeFromStart but positions the range at the end pointer from
    /// offset 8; an owner with both words zero passes and yields a null node.
    /// </summary>
    internal static unsafe std.TreeMapRange* GetSubrangeFromEnd(std.SubrangeOwner* self, std.TreeMapRange* result)
    {
        var node = (std.TreeMap.iterator*)(*(int*)((nint)self + 8));
        *(int*)result = 0;
        if (*(uint*)((nint)self + 4) > (uint)node)
        {
            _invalid_parameter_noinfo();
        }

        *(int*)result = (int)self;
        *(int*)((nint)result + 4) = (int)node;
        return result;
    }

    /// <summary>
    /// Clears both words of the range.
    /// </summary>
    internal static unsafe std.TreeMapRange* ResetTreeMapRange(std.TreeMapRange* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        return self;
    }

    /// <summary>
    /// Compares node words after requiring a shared non-zero container word.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsTreeSetRangeNotEqual(std.TreeSetRange* self, std.TreeSetRange* _Right)
    {
        int container = *(int*)self;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }

        return *(int*)((nint)self + 4) != *(int*)((nint)_Right + 4);
    }

    internal static unsafe std.TreeSet.iterator* ResetTreeSetIterator(std.TreeSet.iterator* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        return self;
    }

    /// <summary>
    /// Casts to the const iterator type and increments in place.
    /// </summary>
    internal static unsafe std.TreeSet.iterator* AdvanceTreeSetIterator(std.TreeSet.iterator* self)
    {
        IncrementTreeIterator((std.TreeSet.const_iterator*)self);
        return self;
    }

    /// <summary>
    /// Equality of node words, after the same container check as the inequality helpers.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsTreeSetIteratorEqual(std.TreeSet.const_iterator* self, std.TreeSet.const_iterator* _Right)
    {
        int container = *(int*)self;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }

        return *(int*)((nint)self + 4) == *(int*)((nint)_Right + 4);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsTreeSetIteratorNotEqual(std.TreeSet.const_iterator* self, std.TreeSet.const_iterator* _Right)
    {
        int container = *(int*)self;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }

        return *(int*)((nint)self + 4) != *(int*)((nint)_Right + 4);
    }

    /// <summary>
    /// Same zeroing of offsets 4, 8 and 12 as InitSubrangeOwner.
    /// </summary>
    internal static unsafe std.SetSubrangeOwner* InitSetSubrangeOwner(std.SetSubrangeOwner* self)
    {
        *(int*)((nint)self + 4) = 0;
        *(int*)((nint)self + 8) = 0;
        *(int*)((nint)self + 12) = 0;
        return self;
    }

    /// <summary>
    /// Same free-then-zero sequence as ClearSubrangeOwner, so repeated calls are harmless.
    /// </summary>
    internal static unsafe void ClearSetSubrangeOwner(std.SetSubrangeOwner* self)
    {
        var buffer = *(uint*)((nint)self + 4);
        if (buffer != 0)
        {
            delete(buffer);
        }

        *(int*)((nint)self + 4) = 0;
        *(int*)((nint)self + 8) = 0;
        *(int*)((nint)self + 12) = 0;
    }

    /// <summary>
    /// Same start-pointer range and begin-not-past-end check as GetSubrangeFromStart.
    /// </summary>
    internal static unsafe std.SetRange* GetSetSubrangeFromStart(std.SetSubrangeOwner* self, std.SetRange* result)
    {
        var node = (std.TreeSet.iterator*)(*(int*)((nint)self + 4));
        *(int*)result = 0;
        if ((uint)node > *(uint*)((nint)self + 8))
        {
            _invalid_parameter_noinfo();
        }

        *(int*)result = (int)self;
        *(int*)((nint)result + 4) = (int)node;
        return result;
    }

    /// <summary>
    /// Same end-pointer range and check as GetSubrangeFromEnd.
    /// </summary>
    internal static unsafe std.SetRange* GetSetSubrangeFromEnd(std.SetSubrangeOwner* self, std.SetRange* result)
    {
        var node = (std.TreeSet.iterator*)(*(int*)((nint)self + 8));
        *(int*)result = 0;
        if (*(uint*)((nint)self + 4) > (uint)node)
        {
            _invalid_parameter_noinfo();
        }

        *(int*)result = (int)self;
        *(int*)((nint)result + 4) = (int)node;
        return result;
    }

    internal static unsafe std.SetRange* ResetSetRange(std.SetRange* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        return self;
    }

    /// <summary>
    /// Compares node words after requiring a shared non-zero container.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsSetRangeKeyNotEqual(std.SetRangeKey* self, std.SetRangeKey* _Right)
    {
        int container = *(int*)self;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }

        return *(int*)((nint)self + 4) != *(int*)((nint)_Right + 4);
    }

    internal static unsafe std.TreeMultiSet.iterator* ResetTreeMultiSetIterator(std.TreeMultiSet.iterator* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        return self;
    }

    internal static unsafe std.TreeMultiSet.iterator* AdvanceTreeMultiSetIterator(std.TreeMultiSet.iterator* self)
    {
        IncrementTreeIterator((std.TreeMultiSet.const_iterator*)self);
        return self;
    }

    /// <summary>
    /// Steps back in place through DecrementTreeIterator and returns self.
    /// </summary>
    internal static unsafe std.TreeMultiSet.iterator* RetreatTreeMultiSetIterator(std.TreeMultiSet.iterator* self)
    {
        DecrementTreeIterator((std.TreeMultiSet.const_iterator*)self);
        return self;
    }

    /// <summary>
    /// Equality of node words after the container check.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsTreeMultiSetIteratorEqual(std.TreeMultiSet.const_iterator* self, std.TreeMultiSet.const_iterator* _Right)
    {
        int container = *(int*)self;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }

        return *(int*)((nint)self + 4) == *(int*)((nint)_Right + 4);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsTreeMultiSetIteratorNotEqual(std.TreeMultiSet.const_iterator* self, std.TreeMultiSet.const_iterator* _Right)
    {
        int container = *(int*)self;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }

        return *(int*)((nint)self + 4) != *(int*)((nint)_Right + 4);
    }

    /// <summary>
    /// Same zeroing of offsets 4, 8 and 12 as InitSubrangeOwner.
    /// </summary>
    internal static unsafe std.MultiSetSubrangeOwner* InitMultiSetSubrangeOwner(std.MultiSetSubrangeOwner* self)
    {
        *(int*)((nint)self + 4) = 0;
        *(int*)((nint)self + 8) = 0;
        *(int*)((nint)self + 12) = 0;
        return self;
    }

    /// <summary>
    /// Frees the buffer at offset 4 when non-zero, then zeroes all three words.
    /// </summary>
    internal static unsafe void ClearMultiSetSubrangeOwner(std.MultiSetSubrangeOwner* self)
    {
        var buffer = *(uint*)((nint)self + 4);
        if (buffer != 0)
        {
            delete(buffer);
        }

        *(int*)((nint)self + 4) = 0;
        *(int*)((nint)self + 8) = 0;
        *(int*)((nint)self + 12) = 0;
    }

    /// <summary>
    /// Start-pointer range with the unsigned begin-not-past-end check.
    /// </summary>
    internal static unsafe std.MultiSetRange* GetMultiSetSubrangeFromStart(std.MultiSetSubrangeOwner* self, std.MultiSetRange* result)
    {
        var node = (std.TreeMultiSet.iterator*)(*(int*)((nint)self + 4));
        *(int*)result = 0;
        if ((uint)node > *(uint*)((nint)self + 8))
        {
            _invalid_parameter_noinfo();
        }

        *(int*)result = (int)self;
        *(int*)((nint)result + 4) = (int)node;
        return result;
    }

    /// <summary>
    /// End-pointer range with the same check.
    /// </summary>
    internal static unsafe std.MultiSetRange* GetMultiSetSubrangeFromEnd(std.MultiSetSubrangeOwner* self, std.MultiSetRange* result)
    {
        var node = (std.TreeMultiSet.iterator*)(*(int*)((nint)self + 8));
        *(int*)result = 0;
        if (*(uint*)((nint)self + 4) > (uint)node)
        {
            _invalid_parameter_noinfo();
        }

        *(int*)result = (int)self;
        *(int*)((nint)result + 4) = (int)node;
        return result;
    }

    internal static unsafe std.MultiSetRange* ResetMultiSetRange(std.MultiSetRange* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        return self;
    }

    /// <summary>
    /// Compares node words after requiring a shared non-zero container.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsMultiSetRangeKeyNotEqual(std.MultiSetRangeKey* self, std.MultiSetRangeKey* _Right)
    {
        int container = *(int*)self;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }

        return *(int*)((nint)self + 4) != *(int*)((nint)_Right + 4);
    }

    /// <summary>
    /// The value is itself the string, so it is destroyed at offset 0.
    /// </summary>
    internal static unsafe void DestroyHfValue(std.HfValue* self)
    {
        DestroyString((std.ResourceHandle*)self);
    }

    internal static unsafe void DestroyHiValue(std.HiValue* self)
    {
        DestroyString((std.ResourceHandle*)self);
    }

    /// <summary>
    /// The string sits at offset 4, after a 4-byte leading field that is not touched.
    /// </summary>
    internal static unsafe void DestroyHlValue(std.HlInfo* self)
    {
        DestroyString((std.ResourceHandle*)((nint)self + 4));
    }

    /// <summary>
    /// Computes the value address by adding 12 to the node; nothing is read.
    /// </summary>
    internal static unsafe std.ResourceHandle* GetNodeValuePointer(std.TreeNode._Node* _Pnode)
    {
        return (std.ResourceHandle*)((nint)_Pnode + 12);
    }

    /// <summary>
    /// Allocates the head node and makes it a sentinel: its link words at 0, 4 and 8 all point back
    /// to the head, its byte at 41 is set to 1, and the count at offset 8 of self starts at 0.
    /// </summary>
    internal static unsafe std.TreeBase* InitTreeBase(std.TreeBase* self, std.AllocatorRef* _Parg, std.EmptyTag* _Al)
    {
        var allocator = *_Parg;
        var head = AllocateHeadNode(self);
        *(int*)((nint)self + 4) = (int)head;
        *(sbyte*)((nint)head + 41) = 1;
        *(int*)((nint)head + 4) = (int)head;
        *(int*)head = (int)head;
        *(int*)((nint)head + 8) = (int)head;
        *(int*)((nint)self + 8) = 0;
        return self;
    }

    /// <summary>
    /// Looks up with LowerBound and wraps the node in an iterator owned by self; no equality check
    /// is made here, so the result is whatever node LowerBound returns, and the null check on self
    /// runs only afterwards.
    /// </summary>
    internal static unsafe std.TreeBase.iterator* FindTreeIterator(std.TreeBase* self, std.TreeBase.iterator* result, std.ResourceHandle* _Keyval)
    {
        var node = LowerBound(self, _Keyval);
        *(int*)result = 0;
        *(int*)((nint)result + 4) = (int)node;
        if (self == null)
        {
            _invalid_parameter_noinfo();
        }

        *(int*)result = (int)self;
        return result;
    }

    internal static unsafe std.ResourceHandle* ReturnElementValue(std.ResourceHandle* _Val)
    {
        return _Val;
    }

    internal static unsafe std.TreeBase.iterator* AdvanceTreeIterator(std.TreeBase.iterator* self)
    {
        IncrementTreeIterator((std.TreeBase.const_iterator*)self);
        return self;
    }

    internal static unsafe std.TreeBase.const_iterator* ResetTreeConstIterator(std.TreeBase.const_iterator* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        return self;
    }

    /// <summary>
    /// The two per-node flag bytes sit at 68 and 69, after the value region that starts at 12.
    /// </summary>
    internal static unsafe sbyte* GetTreeNodeColorFlag(std.TreeNodeBase._Node* _Pnode)
    {
        return (sbyte*)((nint)_Pnode + 68);
    }

    internal static unsafe sbyte* GetTreeNodeIsNilFlag(std.TreeNodeBase._Node* _Pnode)
    {
        return (sbyte*)((nint)_Pnode + 69);
    }

    internal static unsafe std.ResourceHandle* GetTreeNodeValuePointer(std.TreeNodeBase._Node* _Pnode)
    {
        return (std.ResourceHandle*)((nint)_Pnode + 12);
    }

    /// <summary>
    /// Link slots are at offsets 0, 4 and 8, named left, parent and right by these accessors.
    /// </summary>
    internal static unsafe std.TreeNodeBase._Node** GetTreeNodeLeftLink(std.TreeNodeBase._Node* _Pnode)
    {
        return (std.TreeNodeBase._Node**)_Pnode;
    }

    internal static unsafe std.TreeNodeBase._Node** GetTreeNodeParentLink(std.TreeNodeBase._Node* _Pnode)
    {
        return (std.TreeNodeBase._Node**)((nint)_Pnode + 4);
    }

    internal static unsafe std.TreeNodeBase._Node** GetTreeNodeRightLink(std.TreeNodeBase._Node* _Pnode)
    {
        return (std.TreeNodeBase._Node**)((nint)_Pnode + 8);
    }

    /// <summary>
    /// Same sentinel setup as InitTreeBase, except that the flag byte is at 69, the byte
    /// GetTreeNodeIsNilFlag addresses in this node layout.
    /// </summary>
    internal static unsafe std.TreeMap* InitTreeMap(std.TreeMap* self, std.AllocatorRef* _Parg, std.LockTag* _Al)
    {
        var allocator = *_Parg;
        var head = AllocateHeadNode(self);
        *(int*)((nint)self + 4) = (int)head;
        *(sbyte*)((nint)head + 69) = 1;
        *(int*)((nint)head + 4) = (int)head;
        *(int*)head = (int)head;
        *(int*)((nint)head + 8) = (int)head;
        *(int*)((nint)self + 8) = 0;
        return self;
    }

    /// <summary>
    /// Same lookup-then-wrap sequence as FindTreeIterator, with self checked for null after
    /// LowerBound.
    /// </summary>
    internal static unsafe std.TreeMap.iterator* FindTreeMapIterator(std.TreeMap* self, std.TreeMap.iterator* result, std.ResourceHandle* _Keyval)
    {
        var node = LowerBound(self, _Keyval);
        *(int*)result = 0;
        *(int*)((nint)result + 4) = (int)node;
        if (self == null)
        {
            _invalid_parameter_noinfo();
        }

        *(int*)result = (int)self;
        return result;
    }

    /// <summary>
    /// Returns the head node address reinterpreted as a link slot, which is its offset-0 slot, the
    /// one GetTreeNodeLeftLink returns.
    /// </summary>
    internal static unsafe std.TreeNodeBase._Node** GetTreeMapHeadLink(std.TreeMap* self)
    {
        return (std.TreeNodeBase._Node**)*(int*)((nint)self + 4);
    }

    /// <summary>
    /// Offset 8 of the head, the slot GetTreeNodeRightLink also uses.
    /// </summary>
    internal static unsafe std.TreeNodeBase._Node** GetTreeMapHeadRightLink(std.TreeMap* self)
    {
        return (std.TreeNodeBase._Node**)(*(int*)((nint)self + 4) + 8);
    }

    /// <summary>
    /// Offset 4 of the head, the slot GetTreeNodeParentLink returns for ordinary nodes.
    /// </summary>
    internal static unsafe std.TreeNodeBase._Node** GetTreeMapHeadLeftLink(std.TreeMap* self)
    {
        return (std.TreeNodeBase._Node**)(*(int*)((nint)self + 4) + 4);
    }

    internal static unsafe std.LockTag* ReturnTreeNodeAllocator(std.LockTag* self)
    {
        return self;
    }
}
