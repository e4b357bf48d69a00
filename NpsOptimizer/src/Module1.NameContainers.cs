internal unsafe partial class Module1
{
    /// <summary>
    /// Copies the 44-byte blocks in [_First, _Last) so that they end just before _Dest, walking
    /// from the back. Because the last element is copied first, the ranges may overlap when the
    /// destination lies after the source. Only offsets 4, 8, 12 and the handle at 16 are assigned,
    /// and offset 0 is left as it was. Example: _First = 1000, _Last = 1088, _Dest = 2088 copies
    /// 1044 to 2044, then 1000 to 2000, and returns 2000.
    /// </summary>
    internal static NpsOptBlock* CopyRangeBackward(NpsOptBlock* _First, NpsOptBlock* _Last, NpsOptBlock* _Dest, std.forward_iterator_tag forwardTag, std._Nonscalar_ptr_iterator_tag nonscalarTag, std._Range_checked_iterator_tag rangeCheckedTag)
    {
        if (_First != _Last)
        {
            do
            {
                // Both pointers start one past their last element, so each is stepped back by one
                // 44-byte block before any read or write. An empty range (_First == _Last) skips
                // the loop and returns _Dest unchanged.
                _Last = (NpsOptBlock*)((byte*)_Last - 44);
                _Dest = (NpsOptBlock*)((byte*)_Dest - 44);
                // When the destination block is the source block itself, the field copies,
                // including the handle assignment, are skipped.
                if (_Dest != _Last)
                {
                    *(int*)((byte*)_Dest + 8) = *(int*)((byte*)_Last + 8);
                    *(int*)((byte*)_Dest + 12) = *(int*)((byte*)_Last + 12);
                    // The handle at offset 16 is assigned through CopyAssignString rather than copied as raw
                    // bytes.
                    CopyAssignString((std.ResourceHandle*)((byte*)_Dest + 16), (std.ResourceHandle*)((byte*)_Last + 16));
                    *(int*)((byte*)_Dest + 4) = *(int*)((byte*)_Last + 4);
                }
            }
            while (_Last != _First);
        }
        // _Dest now points at the first block written, which is the start of the copied range in
        // the destination.
        return _Dest;
    }

    /// <summary>
    /// Exchanges the 32-bit words at offsets 4, 8 and 12 between the two blocks, using one
    /// temporary that is reused for each word. The word at offset 0 is not touched, so each block
    /// keeps its own value there.
    /// </summary>
    internal static void SwapNodeFields(std.StringBlock* _Left, std.StringBlock* _Right)
    {
        int held = *(int*)((byte*)_Left + 4);
        *(int*)((byte*)_Left + 4) = *(int*)((byte*)_Right + 4);
        *(int*)((byte*)_Right + 4) = held;
        held = *(int*)((byte*)_Left + 8);
        *(int*)((byte*)_Left + 8) = *(int*)((byte*)_Right + 8);
        *(int*)((byte*)_Right + 8) = held;
        held = *(int*)((byte*)_Left + 12);
        *(int*)((byte*)_Left + 12) = *(int*)((byte*)_Right + 12);
        *(int*)((byte*)_Right + 12) = held;
    }

    /// <summary>
    /// Exchanges the words at offsets 4, 8 and 12 of the two blocks in the same order as
    /// SwapNodeFields, and leaves offset 0 alone.
    /// </summary>
    internal static void SwapNodeFieldsPair(std.StringBlock* _Left, std.StringBlock* _Right)
    {
        int held = *(int*)((byte*)_Left + 4);
        *(int*)((byte*)_Left + 4) = *(int*)((byte*)_Right + 4);
        *(int*)((byte*)_Right + 4) = held;
        held = *(int*)((byte*)_Left + 8);
        *(int*)((byte*)_Left + 8) = *(int*)((byte*)_Right + 8);
        *(int*)((byte*)_Right + 8) = held;
        held = *(int*)((byte*)_Left + 12);
        *(int*)((byte*)_Left + 12) = *(int*)((byte*)_Right + 12);
        *(int*)((byte*)_Right + 12) = held;
    }

    /// <summary>
    /// Returns the node pointer stored in the word at offset 4 of the list head.
    /// </summary>
    internal static std.StringBlock* GetListFirstNode(std.NodeListHead* list)
    {
        return *(std.StringBlock**)((byte*)list + 4);
    }

    internal static bool AlwaysEqual(std.EmptyTag* lhs, std.EmptyTag* rhs)
    {
        return true;
    }

    internal static void SwapPointers(std.ResourceHandle** _Left, std.ResourceHandle** _Right)
    {
        std.ResourceHandle* _Tmp = *_Left;
        *_Left = *_Right;
        *_Right = _Tmp;
    }

    internal static std.ios_base* ApplyStreamFlags(std.ios_base* _Iosbase)
    {
        // Passes 8192 and 12288 to SetFlags as the flag value and mask for this stream.
        SetFlags(_Iosbase, 8192, 12288);
        return _Iosbase;
    }

    internal static float floorf(float _X)
    {
        return (float)System.Math.Floor(_X);
    }

    internal static float floor(float _X)
    {
        return (float)System.Math.Floor(_X);
    }

    /// <summary>
    /// The count is the 32-bit word at offset 12 of the component, read as is with no range check.
    /// </summary>
    internal static int GetComponentCount(datacomponent.DataComponent* component)
    {
        return *(int*)((byte*)component + 12);
    }

    /// <summary>
    /// The three Set pointers sit in consecutive words at offsets 56, 60 and 64 of the table. This
    /// accessor and the next two each return one of them without a null check.
    /// </summary>
    internal static datacomponent.Set* GetFirstSet(datacomponent.Table3D* table)
    {
        return (datacomponent.Set*)*(int*)((byte*)table + 56);
    }

    internal static datacomponent.Set* GetSecondSet(datacomponent.Table3D* table)
    {
        return (datacomponent.Set*)*(int*)((byte*)table + 60);
    }

    internal static datacomponent.Set* GetThirdSet(datacomponent.Table3D* table)
    {
        return (datacomponent.Set*)*(int*)((byte*)table + 64);
    }

    /// <summary>
    /// Destroys the handle held at component + 16, which is offset 4 inside the holder placed at
    /// offset 12. The component's memory is freed only when bit 0 of flags is set.
    /// </summary>
    internal static void* DestroyComponent(datacomponent.DataComponent* component, uint flags)
    {
        std.ValueHolder* holder = (std.ValueHolder*)((byte*)component + 12);
        DestroyString((std.ResourceHandle*)((byte*)holder + 4));
        // Only the low bit is tested. Flags 1 or 3 free the component, while 0 or 2 leave its
        // memory allocated after the handle is destroyed.
        if ((flags & 1u) != 0u)
        {
            delete((void*)component);
        }
        // The pointer value is returned in both cases. When bit 0 was set, it no longer refers to
        // live memory.
        return (void*)component;
    }

    /// <summary>
    /// Builds an iterator whose container word (offset 0) is the list and whose node word (offset
    /// 4) is the list's head node pointer, copied from offset 4 of the list.
    /// </summary>
    internal static std.NameComponentMap.iterator* InitBeginIterator(std.NameComponentMap* list, std.NameComponentMap.iterator* result)
    {
        *(int*)((byte*)result + 4) = *(int*)((byte*)list + 4);
        *(std.NameComponentMap**)result = list;
        return result;
    }

    /// <summary>
    /// Zeroes both the container word and the node word, so the iterator belongs to no container.
    /// </summary>
    internal static std.NameComponentMap.iterator* ResetIterator(std.NameComponentMap.iterator* iterator)
    {
        *(int*)iterator = 0;
        *(int*)((byte*)iterator + 4) = 0;
        return iterator;
    }

    internal static std.NameComponentMap.iterator* FinalizeIterator(std.NameComponentMap.iterator* iterator)
    {
        ResetConstIterator((std.NameComponentMap.const_iterator*)iterator);
        return iterator;
    }

    /// <summary>
    /// Checked equality of two iterators. Both must name the same non-null container (offset 0), or
    /// _invalid_parameter_noinfo is called. The result compares only the node words at offset 4.
    /// </summary>
    internal static bool IterEquals(std.NameComponentMap.const_iterator* iterator, std.NameComponentMap.const_iterator* _Right)
    {
        int container = *(int*)iterator;
        // A zero container means the iterator was reset or never bound. A mismatch means the
        // iterators come from different containers. Both go to _invalid_parameter_noinfo, and the
        // comparison below runs only if that call returns.
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }
        return *(int*)((byte*)iterator + 4) == *(int*)((byte*)_Right + 4);
    }

    /// <summary>
    /// Same container check as IterEquals, but the result is true when the node words at offset 4
    /// differ.
    /// </summary>
    internal static bool IterNotEquals(std.NameComponentMap.const_iterator* iterator, std.NameComponentMap.const_iterator* _Right)
    {
        int container = *(int*)iterator;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }
        return *(int*)((byte*)iterator + 4) != *(int*)((byte*)_Right + 4);
    }

    /// <summary>
    /// The vector keeps three pointers: first at offset 4, last (one past the live names) at 8, and
    /// end of capacity at 12. All zero is the empty state that GetVectorSize and GetVectorCapacity
    /// read as 0.
    /// </summary>
    internal static std.NameVector* InitEmptyVector(std.NameVector* vector)
    {
        *(int*)((byte*)vector + 4) = 0;
        *(int*)((byte*)vector + 8) = 0;
        *(int*)((byte*)vector + 12) = 0;
        return vector;
    }

    /// <summary>
    /// Construction of the vector with _Count copies of *_Val is done entirely by
    /// ConstructFilledVector. The vector pointer is returned so calls can be chained.
    /// </summary>
    internal static std.NameVector* InitVectorFilled(std.NameVector* vector, uint _Count, npsopt.NpsOptName* _Val)
    {
        ConstructFilledVector(vector, _Count, _Val);
        return vector;
    }

    /// <summary>
    /// The buffer at offset 4 is freed only if it is non-null. All three pointers are then zeroed,
    /// so a second call, or a later size or capacity query, sees an empty vector and does not free
    /// the same buffer again.
    /// </summary>
    internal static void ReleaseVectorStorage(std.NameVector* vector)
    {
        void* first = *(void**)((byte*)vector + 4);
        if (first != null)
        {
            delete(first);
        }
        *(int*)((byte*)vector + 4) = 0;
        *(int*)((byte*)vector + 8) = 0;
        *(int*)((byte*)vector + 12) = 0;
    }

    /// <summary>
    /// Copy-assigns the names of _Right into vector. It chooses among three strategies by comparing
    /// the source size with the target's size and capacity. Names are 4 bytes each, so every count
    /// becomes a byte offset by multiplying by 4.
    /// </summary>
    internal static std.NameVector* AssignVector(std.NameVector* vector, std.NameVector* _Right)
    {
        // Self-assignment is skipped entirely, so no buffer is overwritten or freed while it is
        // also being read.
        if (vector != _Right)
        {
            uint rightCount = GetVectorSize(_Right);
            // An empty source goes through ClearVector, and the buffer is neither copied into nor
            // allocated.
            if (rightCount == 0u)
            {
                ClearVector(vector);
            }
            else
            {
                npsopt.NpsOptName* rightFirst = (npsopt.NpsOptName*)*(int*)((byte*)_Right + 4);
                npsopt.NpsOptName* first = (npsopt.NpsOptName*)*(int*)((byte*)vector + 4);
                // Case one: the source fits in the target's live part. The names are copied over
                // the first rightCount slots, and last is moved to first + rightCount * 4.
                // Example: size 5 and a source of 3 put last at first + 12.
                if (rightCount <= GetVectorSize(vector))
                {
                    CopyRangeToDest(rightFirst, (npsopt.NpsOptName*)*(int*)((byte*)_Right + 8), first);
                    *(int*)((byte*)vector + 8) = (int)(npsopt.NpsOptName*)((byte*)first + rightCount * 4);
                }
                else if (rightCount <= GetVectorCapacity(vector))
                {
                    // The source is longer than the live part but fits the capacity. The first
                    // size() names overwrite the live slots, and the rest go through CopyIntoSlots into raw
                    // slots past the old end. For example, with size 2 and a source of 5, split is
                    // rightFirst + 8 bytes.
                    npsopt.NpsOptName* split = (npsopt.NpsOptName*)((byte*)rightFirst + GetVectorSize(vector) * 4);
                    CopyRangeToDest(rightFirst, split, first);
                    *(int*)((byte*)vector + 8) = (int)CopyIntoSlots(vector, split, (npsopt.NpsOptName*)*(int*)((byte*)_Right + 8), (npsopt.NpsOptName*)*(int*)((byte*)vector + 8));
                }
                else
                {
                    // Case three: the source exceeds the capacity. The old buffer is freed before
                    // new storage is reserved. ReserveVector then zeroes the three stale pointers
                    // before allocating.
                    if (first != null)
                    {
                        delete((void*)first);
                    }
                    // ReserveVector allocates exactly GetVectorSize(_Right) slots, with first and
                    // last set to the start. CopyIntoSlots then fills from the source's first to
                    // its last, and its return value becomes the new last.
                    if (ReserveVector(vector, GetVectorSize(_Right)))
                    {
                        *(int*)((byte*)vector + 8) = (int)CopyIntoSlots(vector, (npsopt.NpsOptName*)*(int*)((byte*)_Right + 4), (npsopt.NpsOptName*)*(int*)((byte*)_Right + 8), (npsopt.NpsOptName*)*(int*)((byte*)vector + 4));
                    }
                }
            }
        }
        return vector;
    }

    /// <summary>
    /// Returns a checked iterator at the first name, with the vector as its container word. If
    /// first lies above last, _invalid_parameter_noinfo is called before the iterator is filled in.
    /// </summary>
    internal static std.VectorDistance* GetVectorBegin(std.NameVector* vector, std.VectorDistance* result)
    {
        npsopt.NpsOptName* first = *(npsopt.NpsOptName**)((byte*)vector + 4);
        *(int*)result = 0;
        if (!(first <= *(npsopt.NpsOptName**)((byte*)vector + 8)))
        {
            _invalid_parameter_noinfo();
        }
        *(std.NameVector**)result = vector;
        *(npsopt.NpsOptName**)((byte*)result + 4) = first;
        return result;
    }

    /// <summary>
    /// Returns a checked iterator at last, the one-past-end position, after the same first &lt;=
    /// last check that GetVectorBegin makes.
    /// </summary>
    internal static std.VectorDistance* GetVectorEnd(std.NameVector* vector, std.VectorDistance* result)
    {
        npsopt.NpsOptName* last = *(npsopt.NpsOptName**)((byte*)vector + 8);
        *(int*)result = 0;
        if (!(*(npsopt.NpsOptName**)((byte*)vector + 4) <= last))
        {
            _invalid_parameter_noinfo();
        }
        *(std.NameVector**)result = vector;
        *(npsopt.NpsOptName**)((byte*)result + 4) = last;
        return result;
    }

    /// <summary>
    /// A null first pointer means the vector has no buffer, so the result is 0 without reading
    /// last.
    /// </summary>
    internal static uint GetVectorSize(std.NameVector* vector)
    {
        int first = *(int*)((byte*)vector + 4);
        if (first == 0)
        {
            return 0u;
        }
        // The byte distance is divided by 4 through a right shift. Example: first = 0x1000 and
        // last = 0x100C give 12 bytes, so the size is 3.
        return (uint)((*(int*)((byte*)vector + 8) - first) >> 2);
    }

    /// <summary>
    /// Copy-constructs a list of 4-byte entries from source. The element count comes from the
    /// source's first and last words (offsets 4 and 8), and a fresh buffer of exactly that size is
    /// reserved.
    /// </summary>
    internal static std.NativeHandle* InitEmptyList(std.NativeHandle* list, std.NativeHandle* source)
    {
        *(int*)((byte*)list + 4) = 0;
        *(int*)((byte*)list + 8) = 0;
        *(int*)((byte*)list + 12) = 0;
        // The list is rebuilt from the source in a buffer of its own.
        uint count = (uint)((*(int*)((byte*)source + 8) - *(int*)((byte*)source + 4)) >> 2);
        // ReserveList returns false for a count of 0. An empty source therefore leaves the list
        // all zero and allocates nothing. Otherwise count * 4 bytes are copied, and last is set to
        // first + count * 4.
        if (ReserveList(list, count))
        {
            System.Buffer.MemoryCopy((void*)*(int*)((byte*)source + 4), (void*)*(int*)((byte*)list + 4), count * 4, count * 4);
            *(int*)((byte*)list + 8) = *(int*)((byte*)list + 4) + (int)count * 4;
        }
        return list;
    }

    internal static std.VectorDistance* InitNullIterator(std.VectorDistance* iterator)
    {
        *(int*)iterator = 0;
        *(int*)((byte*)iterator + 4) = 0;
        return iterator;
    }

    /// <summary>
    /// Checked inequality with the same container rule as IterEquals. The result is true when the
    /// position words at offset 4 differ.
    /// </summary>
    internal static bool IsDifferentIterator(std.NameIterator* iterator, std.NameIterator* _Right)
    {
        int container = *(int*)iterator;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }
        return *(int*)((byte*)iterator + 4) != *(int*)((byte*)_Right + 4);
    }

    /// <summary>
    /// Installs a freshly allocated head node at offset 4 and sets the element count at offset 8 to
    /// zero.
    /// </summary>
    internal static std.MapContainer* InitMapHead(std.MapContainer* map)
    {
        *(void**)((byte*)map + 4) = AllocateHeadNode(map);
        *(int*)((byte*)map + 8) = 0;
        return map;
    }

    internal static void FreeMapHead(std.MapContainer* map)
    {
        // EraseAll runs while the head node is still allocated. The head is deleted only afterwards,
        // and its slot is cleared so it is not freed twice.
        EraseAll(map);
        delete(*(void**)((byte*)map + 4));
        *(int*)((byte*)map + 4) = 0;
    }

    /// <summary>
    /// Only the handle at offset 4 of the pair is destroyed. The 4-byte key at offset 0 needs no
    /// cleanup.
    /// </summary>
    internal static void DestroyPairValue(std.TypeNamePair* pair)
    {
        DestroyString((std.ResourceHandle*)((byte*)pair + 4));
    }

    /// <summary>
    /// The pair's vector starts at offset 4, so its first, last and end pointers are at pair
    /// offsets 8, 12 and 16. The buffer is freed if present, and all three pointers are zeroed.
    /// </summary>
    internal static void ClearPairVector(std.NameVectorPair* pair)
    {
        std.NameVector* vector = (std.NameVector*)((byte*)pair + 4);
        void* first = *(void**)((byte*)vector + 4);
        if (first != null)
        {
            delete(first);
        }
        *(int*)((byte*)vector + 4) = 0;
        *(int*)((byte*)vector + 8) = 0;
        *(int*)((byte*)vector + 12) = 0;
    }

    internal static std.LhContainer* InitListHead(std.LhContainer* list, std.SourceRef* _Parg, std.NativeRecordF* _Al)
    {
        // Sets up an empty tree: the head node's flag byte at offset 21 is set to 1 and its links
        // at offsets 0, 4 and 8 all point back to itself. Any walk that follows a link from the
        // head therefore returns to the head. The count at offset 8 of the list is set to zero.
        std.LuNode._Node* head = AllocateHeadNode(list);
        *(std.LuNode._Node**)((byte*)list + 4) = head;
        *((sbyte*)head + 21) = 1;
        *(std.LuNode._Node**)((byte*)head + 4) = head;
        *(std.LuNode._Node**)head = head;
        *(std.LuNode._Node**)((byte*)head + 8) = head;
        *(int*)((byte*)list + 8) = 0;
        return list;
    }

    /// <summary>
    /// Returns the allocator argument as is. This accessor and its companions below read nothing
    /// from the object.
    /// </summary>
    internal static std.NativeRecordF* GetAllocatorSelf(std.NativeRecordF* allocator)
    {
        return allocator;
    }

    /// <summary>
    /// Assignment returns the target unchanged without reading other.
    /// </summary>
    internal static std.NativeRecordF* AssignAllocator(std.NativeRecordF* allocator, std.NativeRecordF* other)
    {
        return allocator;
    }

    internal static std.NameAllocator* GetNodeAllocatorRef(std.NameAllocator* allocator)
    {
        return allocator;
    }

    internal static std.NameAllocator* AssignNodeAllocator(std.NameAllocator* allocator, std.NameAllocator* other)
    {
        return allocator;
    }

    internal static void FreeBlock(std.NameAllocator* allocator, npsopt.NpsOptName* _Ptr, uint count)
    {
        delete((void*)_Ptr);
    }

    /// <summary>
    /// Same empty-head setup as InitListHead, except that the flag byte of this node type is at
    /// offset 45. The three links at offsets 0, 4 and 8 are aimed at the head itself.
    /// </summary>
    internal static std.AaContainer* InitSetHead(std.AaContainer* set, std.AllocatorRef* _Parg, std.AllocTag* _Al)
    {
        std.CvNode._Node* head = AllocateHeadNode(set);
        *(std.CvNode._Node**)((byte*)set + 4) = head;
        *((sbyte*)head + 45) = 1;
        *(std.CvNode._Node**)((byte*)head + 4) = head;
        *(std.CvNode._Node**)head = head;
        *(std.CvNode._Node**)((byte*)head + 8) = head;
        *(int*)((byte*)set + 8) = 0;
        return set;
    }

    internal static std.AllocTag* GetSetAllocatorSelf(std.AllocTag* allocator)
    {
        return allocator;
    }

    internal static std.AllocTag* AssignSetAllocator(std.AllocTag* allocator, std.AllocTag* other)
    {
        return allocator;
    }

    /// <summary>
    /// The key of a node starts at offset 12, right after the three link words at offsets 0, 4 and
    /// 8.
    /// </summary>
    internal static datacomponent.ComponentType* GetNodeComponentType(std.TypeNameTree._Node* _Pnode)
    {
        return (datacomponent.ComponentType*)((byte*)_Pnode + 12);
    }

    /// <summary>
    /// Empty-head setup for this tree, whose flag byte is at offset 45 (the same offset
    /// GetNodeIsNilFlag returns). The links point at the head, and the count at offset 8 starts at
    /// zero.
    /// </summary>
    internal static std.TypeNameMap* InitTypeNameMapHead(std.TypeNameMap* set, std.NodeRef* _Parg, std.TypeNameNodeAllocator* _Al)
    {
        std.TypeNameTree._Node* head = AllocateHeadNode(set);
        *(std.TypeNameTree._Node**)((byte*)set + 4) = head;
        *((sbyte*)head + 45) = 1;
        *(std.TypeNameTree._Node**)((byte*)head + 4) = head;
        *(std.TypeNameTree._Node**)head = head;
        *(std.TypeNameTree._Node**)((byte*)head + 8) = head;
        *(int*)((byte*)set + 8) = 0;
        return set;
    }

    /// <summary>
    /// The iterator's node word is the head node read from offset 4 of set, so it refers to the
    /// head position rather than to any stored element.
    /// </summary>
    internal static std.TypeNameMap.iterator* MakeTypeNameMapIterator(std.TypeNameMap* set, std.TypeNameMap.iterator* result)
    {
        *(int*)((byte*)result + 4) = *(int*)((byte*)set + 4);
        *(std.TypeNameMap**)result = set;
        return result;
    }

    /// <summary>
    /// Returns an iterator at the node that LowerBound finds for _Keyval in set. The result's
    /// container word is written only after the null check on set.
    /// </summary>
    internal static std.TypeNameMap.iterator* FindTypeNameEntry(std.TypeNameMap* set, std.TypeNameMap.iterator* result, datacomponent.ComponentType* _Keyval)
    {
        // The node from LowerBound is stored as is, so a key that is absent yields whatever node
        // LowerBound returns and not a separate "not found" value.
        std.TypeNameTree._Node* node = LowerBound(set, _Keyval);
        *(int*)result = 0;
        *(std.TypeNameTree._Node**)((byte*)result + 4) = node;
        // A null set calls _invalid_parameter_noinfo before the container word is written.
        // LowerBound has already run with the same pointer by this point.
        if (set == null)
        {
            _invalid_parameter_noinfo();
        }
        *(std.TypeNameMap**)result = set;
        return result;
    }

    internal static std.TypeNameNodeAllocator* GetTypeNameNodeAllocatorSelf(std.TypeNameNodeAllocator* allocator)
    {
        return allocator;
    }

    internal static std.TypeNameNodeAllocator* AssignTypeNameNodeAllocator(std.TypeNameNodeAllocator* allocator, std.TypeNameNodeAllocator* other)
    {
        return allocator;
    }

    /// <summary>
    /// Orders two keys by their first 32-bit word as signed integers. Example: -1 sorts before 0,
    /// and equal words give false both ways.
    /// </summary>
    internal static bool CompareComponentTypes(std.NodeRef* comparer, datacomponent.ComponentType* _Left, datacomponent.ComponentType* _Right)
    {
        return *(int*)_Left < *(int*)_Right;
    }

    /// <summary>
    /// The stored name starts at offset 12 of this node, after the three link words.
    /// </summary>
    internal static npsopt.NpsOptName* GetNodeName(std.NameVectorTree._Node* _Pnode)
    {
        return (npsopt.NpsOptName*)((byte*)_Pnode + 12);
    }

    /// <summary>
    /// Empty-head setup for this tree, whose flag byte is at offset 33, matching
    /// GetMapNodeIsNilFlag. The links are self-pointing and the size starts at zero.
    /// </summary>
    internal static std.NameVectorMap* InitMapHeadNode(std.NameVectorMap* map, std.SourceRef* _Parg, std.NameVectorNodeAllocator* _Al)
    {
        std.NameVectorTree._Node* head = AllocateHeadNode(map);
        *(std.NameVectorTree._Node**)((byte*)map + 4) = head;
        *((sbyte*)head + 33) = 1;
        *(std.NameVectorTree._Node**)((byte*)head + 4) = head;
        *(std.NameVectorTree._Node**)head = head;
        *(std.NameVectorTree._Node**)((byte*)head + 8) = head;
        *(int*)((byte*)map + 8) = 0;
        return map;
    }

    /// <summary>
    /// Builds an iterator that points at the head node of map, read from offset 4, with map as its
    /// container.
    /// </summary>
    internal static std.NameVectorMap.iterator* MakeMapIterator(std.NameVectorMap* map, std.NameVectorMap.iterator* result)
    {
        *(int*)((byte*)result + 4) = *(int*)((byte*)map + 4);
        *(std.NameVectorMap**)result = map;
        return result;
    }

    /// <summary>
    /// Same pattern as FindTypeNameEntry: the node comes from LowerBound, and the container word is
    /// set after the null check on map.
    /// </summary>
    internal static std.NameVectorMap.iterator* FindMapEntry(std.NameVectorMap* map, std.NameVectorMap.iterator* result, npsopt.NpsOptName* _Keyval)
    {
        std.NameVectorTree._Node* node = LowerBound(map, _Keyval);
        *(int*)result = 0;
        *(std.NameVectorTree._Node**)((byte*)result + 4) = node;
        if (map == null)
        {
            _invalid_parameter_noinfo();
        }
        *(std.NameVectorMap**)result = map;
        return result;
    }

    internal static std.NameVectorNodeAllocator* GetMapAllocatorSelf(std.NameVectorNodeAllocator* allocator)
    {
        return allocator;
    }

    /// <summary>
    /// Empty-head setup with the flag byte at offset 45. All three head links point back to the
    /// head, and the count at offset 8 is zeroed.
    /// </summary>
    internal static std.AbContainer* InitTreeHead(std.AbContainer* tree, std.AllocatorRef* _Parg, std.NodeBase* _Al)
    {
        std.CwTree._Node* head = AllocateHeadNode(tree);
        *(std.CwTree._Node**)((byte*)tree + 4) = head;
        *((sbyte*)head + 45) = 1;
        *(std.CwTree._Node**)((byte*)head + 4) = head;
        *(std.CwTree._Node**)head = head;
        *(std.CwTree._Node**)((byte*)head + 8) = head;
        *(int*)((byte*)tree + 8) = 0;
        return tree;
    }

    internal static std.NodeBase* GetTreeAllocatorSelf(std.NodeBase* allocator)
    {
        return allocator;
    }

    /// <summary>
    /// Same empty-head layout as InitTreeHead: flag at offset 45, self-linked head and count zero.
    /// </summary>
    internal static std.GqContainer* InitHashHead(std.GqContainer* container, std.SourceRef* _Parg, std.BufferTag* _Al)
    {
        std.JhTree._Node* head = AllocateHeadNode(container);
        *(std.JhTree._Node**)((byte*)container + 4) = head;
        *((sbyte*)head + 45) = 1;
        *(std.JhTree._Node**)((byte*)head + 4) = head;
        *(std.JhTree._Node**)head = head;
        *(std.JhTree._Node**)((byte*)head + 8) = head;
        *(int*)((byte*)container + 8) = 0;
        return container;
    }

    internal static std.BufferTag* GetHashAllocatorSelf(std.BufferTag* allocator)
    {
        return allocator;
    }

    /// <summary>
    /// The name of a node sits at offset 12, just past the three link words.
    /// </summary>
    internal static npsopt.NpsOptName* GetEntryName(std.NameComponentTree._Node* _Pnode)
    {
        return (npsopt.NpsOptName*)((byte*)_Pnode + 12);
    }

    /// <summary>
    /// Empty-head setup for the name tree, whose flag byte is at offset 21. FreeNameTree tests this
    /// same byte to know where to stop.
    /// </summary>
    internal static std.NameComponentMap* InitNameComponentMapHead(std.NameComponentMap* list, std.SourceRef* _Parg, std.StateTag* _Al)
    {
        std.NameComponentTree._Node* head = AllocateHeadNode(list);
        *(std.NameComponentTree._Node**)((byte*)list + 4) = head;
        *((sbyte*)head + 21) = 1;
        *(std.NameComponentTree._Node**)((byte*)head + 4) = head;
        *(std.NameComponentTree._Node**)head = head;
        *(std.NameComponentTree._Node**)((byte*)head + 8) = head;
        *(int*)((byte*)list + 8) = 0;
        return list;
    }

    /// <summary>
    /// Returns an iterator at the node that LowerBound finds for _Keyval. The null check on list
    /// comes after that lookup.
    /// </summary>
    internal static std.NameComponentMap.iterator* FindNameEntry(std.NameComponentMap* list, std.NameComponentMap.iterator* result, npsopt.NpsOptName* _Keyval)
    {
        std.NameComponentTree._Node* node = LowerBound(list, _Keyval);
        *(int*)result = 0;
        *(std.NameComponentTree._Node**)((byte*)result + 4) = node;
        if (list == null)
        {
            _invalid_parameter_noinfo();
        }
        *(std.NameComponentMap**)result = list;
        return result;
    }

    /// <summary>
    /// Frees every node reachable from _Rootnode. It recurses into the link at offset 8, then
    /// follows the link at offset 0 in a loop, and stops at a node whose flag byte at offset 21 is
    /// nonzero. Because the head node carries that flag, the head itself is never freed here.
    /// </summary>
    internal static void FreeNameTree(std.NameComponentMap* list, std.NameComponentTree._Node* _Rootnode)
    {
        std.NameComponentTree._Node* _Tmp = _Rootnode;
        // A root that is already flagged, such as the head of an empty tree, frees nothing.
        if (*((sbyte*)_Rootnode + 21) == 0)
        {
            do
            {
                // The subtree under the link at offset 8 is released first, while the current node
                // is still valid to read.
                FreeNameTree(list, *(std.NameComponentTree._Node**)((byte*)_Tmp + 8));
                // The next node is read from offset 0 before the current node is deleted, because
                // reading it afterwards would touch freed memory.
                _Tmp = *(std.NameComponentTree._Node**)_Tmp;
                delete((void*)_Rootnode);
                _Rootnode = _Tmp;
            }
            while (*((sbyte*)_Tmp + 21) == 0);
        }
    }

    /// <summary>
    /// Returns the head node's address as a link pointer, meaning its word at offset 0. The next
    /// two accessors return the head's words at offsets 8 and 4.
    /// </summary>
    internal static std.NameComponentTree._Node** GetNameHeadLink(std.NameComponentMap* list)
    {
        return (std.NameComponentTree._Node**)*(byte**)((byte*)list + 4);
    }

    internal static std.NameComponentTree._Node** GetNameRightLink(std.NameComponentMap* list)
    {
        return (std.NameComponentTree._Node**)(*(byte**)((byte*)list + 4) + 8);
    }

    internal static std.NameComponentTree._Node** GetNameLeftLink(std.NameComponentMap* list)
    {
        return (std.NameComponentTree._Node**)(*(byte**)((byte*)list + 4) + 4);
    }

    internal static std.StateTag* GetNameAllocatorSelf(std.StateTag* allocator)
    {
        return allocator;
    }

    /// <summary>
    /// Builds an iterator on _Pnode. The node word is written first, and the container word is
    /// written only after the null check on _Plist.
    /// </summary>
    internal static std.NameComponentMap.iterator* InitIteratorAtNode(std.NameComponentMap.iterator* iterator, std.NameComponentTree._Node* _Pnode, std.NameComponentMap* _Plist)
    {
        *(int*)iterator = 0;
        *(std.NameComponentTree._Node**)((byte*)iterator + 4) = _Pnode;
        if (_Plist == null)
        {
            _invalid_parameter_noinfo();
        }
        *(std.NameComponentMap**)iterator = _Plist;
        return iterator;
    }

    /// <summary>
    /// Clears both iterator words. IterEquals and its relatives treat a cleared iterator's zero
    /// container word as invalid.
    /// </summary>
    internal static std.NameComponentMap.const_iterator* ResetConstIterator(std.NameComponentMap.const_iterator* iterator)
    {
        *(int*)iterator = 0;
        *(int*)((byte*)iterator + 4) = 0;
        return iterator;
    }

    /// <summary>
    /// Resets the iterator through ResetConstIterator and returns it.
    /// </summary>
    internal static std.NameComponentMap.const_iterator* FinalizeConstIterator(std.NameComponentMap.const_iterator* iterator)
    {
        ResetConstIterator(iterator);
        return iterator;
    }

    /// <summary>
    /// The node is held in the iterator's second word, at offset 4.
    /// </summary>
    internal static std.NameComponentTree._Node* GetIteratorNode(std.NameComponentMap.const_iterator* iterator)
    {
        return *(std.NameComponentTree._Node**)((byte*)iterator + 4);
    }

    /// <summary>
    /// Both halves are plain 4-byte copies: the name into offset 0 and the component pointer into
    /// offset 4. No ownership is transferred or counted.
    /// </summary>
    internal static std.NameComponentPair* MakeNameComponentPair(std.NameComponentPair* pair, npsopt.NpsOptName* _Val1, datacomponent.DataComponent** _Val2)
    {
        *(int*)pair = *(int*)_Val1;
        *(int*)((byte*)pair + 4) = *(int*)_Val2;
        return pair;
    }

    /// <summary>
    /// Capacity is the number of 4-byte slots from first to the end pointer at offset 12, and 0
    /// when there is no buffer. Example: first = 0x2000 and end = 0x2020 give 8.
    /// </summary>
    internal static uint GetVectorCapacity(std.NameVector* vector)
    {
        int first = *(int*)((byte*)vector + 4);
        if (first == 0)
        {
            return 0u;
        }
        return (uint)((*(int*)((byte*)vector + 12) - first) >> 2);
    }

    /// <summary>
    /// Replaces the vector's pointers with a new buffer of exactly _Capacity names, with first and
    /// last at its start. It returns false when nothing was allocated. Any old buffer must have
    /// been freed beforehand, because its pointers are overwritten here.
    /// </summary>
    internal static bool ReserveVector(std.NameVector* vector, uint _Capacity)
    {
        *(int*)((byte*)vector + 4) = 0;
        *(int*)((byte*)vector + 8) = 0;
        *(int*)((byte*)vector + 12) = 0;
        // With a capacity of 0 the vector is left all zero and no allocation is made.
        if (_Capacity == 0u)
        {
            return false;
        }
        // 1073741823 names of 4 bytes each come to 4294967292 bytes, which still fits in 32 bits.
        // A larger count calls ThrowNameVectorTooLong.
        if (1073741823u < _Capacity)
        {
            ThrowNameVectorTooLong();
        }
        // last equals first, so the vector is empty but has room. Example: _Capacity 3 sets end to
        // storage + 12.
        npsopt.NpsOptName* storage = AllocateNames((std.NameAllocator*)vector, _Capacity);
        *(int*)((byte*)vector + 4) = (int)storage;
        *(int*)((byte*)vector + 8) = (int)storage;
        *(int*)((byte*)vector + 12) = (int)(npsopt.NpsOptName*)((byte*)storage + _Capacity * 4);
        return true;
    }

    internal static void EmptyRangeCopy(std.NameVector* vector, npsopt.NpsOptName* _First, npsopt.NpsOptName* _Last)
    {
    }

    /// <summary>
    /// Frees the name buffer if one exists, then zeroes first, last and end, so the vector reads as
    /// empty and the buffer cannot be freed a second time.
    /// </summary>
    internal static void DeallocateVector(std.NameVector* vector)
    {
        void* first = *(void**)((byte*)vector + 4);
        if (first != null)
        {
            delete(first);
        }
        *(int*)((byte*)vector + 4) = 0;
        *(int*)((byte*)vector + 8) = 0;
        *(int*)((byte*)vector + 12) = 0;
    }

    internal static std.VectorAllocatorView* GetAllocatorView(std.VectorAllocatorView* view, std.NameAllocator* _Al)
    {
        return view;
    }

    /// <summary>
    /// Capacity in 4-byte Set pointers, from first (offset 4) to end (offset 12). It is 0 when
    /// there is no buffer.
    /// </summary>
    internal static uint GetListCapacity(std.NativeHandle* list)
    {
        int first = *(int*)((byte*)list + 4);
        if (first == 0)
        {
            return 0u;
        }
        return (uint)((*(int*)((byte*)list + 12) - first) >> 2);
    }

    /// <summary>
    /// Returns a checked iterator at the first Set pointer. The list becomes the container word
    /// after the first &lt;= last check.
    /// </summary>
    internal static std.SetIterator* GetListBegin(std.NativeHandle* list, std.SetIterator* result)
    {
        datacomponent.Set** first = *(datacomponent.Set***)((byte*)list + 4);
        *(int*)result = 0;
        if (!(first <= *(datacomponent.Set***)((byte*)list + 8)))
        {
            _invalid_parameter_noinfo();
        }
        *(std.NativeHandle**)result = list;
        *(datacomponent.Set***)((byte*)result + 4) = first;
        return result;
    }

    /// <summary>
    /// Returns a checked one-past-end iterator. GetListEndConst below builds the same value in the
    /// other iterator type.
    /// </summary>
    internal static std.SetIterator2* GetListEnd(std.NativeHandle* list, std.SetIterator2* result)
    {
        datacomponent.Set** last = *(datacomponent.Set***)((byte*)list + 8);
        *(int*)result = 0;
        if (!(*(datacomponent.Set***)((byte*)list + 4) <= last))
        {
            _invalid_parameter_noinfo();
        }
        *(std.NativeHandle**)result = list;
        *(datacomponent.Set***)((byte*)result + 4) = last;
        return result;
    }

    internal static std.SetIterator* GetListEndConst(std.NativeHandle* list, std.SetIterator* result)
    {
        datacomponent.Set** last = *(datacomponent.Set***)((byte*)list + 8);
        *(int*)result = 0;
        if (!(*(datacomponent.Set***)((byte*)list + 4) <= last))
        {
            _invalid_parameter_noinfo();
        }
        *(std.NativeHandle**)result = list;
        *(datacomponent.Set***)((byte*)result + 4) = last;
        return result;
    }

    /// <summary>
    /// Same contract as ReserveVector: any existing pointers are overwritten. The return value is
    /// false and the list stays all zero for a capacity of 0, otherwise exactly _Capacity slots are
    /// allocated with first = last.
    /// </summary>
    internal static bool ReserveList(std.NativeHandle* list, uint _Capacity)
    {
        *(int*)((byte*)list + 4) = 0;
        *(int*)((byte*)list + 8) = 0;
        *(int*)((byte*)list + 12) = 0;
        if (_Capacity == 0u)
        {
            return false;
        }
        // Same 32-bit byte-size limit as ReserveVector, here for 4-byte Set pointers. A larger
        // request calls ThrowSetVectorTooLong.
        if (1073741823u < _Capacity)
        {
            ThrowSetVectorTooLong();
        }
        // The allocator is taken from the list object itself, cast to the allocator type. The end
        // pointer lands at storage + _Capacity * 4.
        datacomponent.Set** storage = AllocateSetPointers((std.SetPointerAllocator*)list, _Capacity);
        *(int*)((byte*)list + 4) = (int)storage;
        *(int*)((byte*)list + 8) = (int)storage;
        *(int*)((byte*)list + 12) = (int)(datacomponent.Set**)((byte*)storage + _Capacity * 4);
        return true;
    }

    /// <summary>
    /// Writes the pointer in *_Val into each of _Count consecutive slots starting at _Ptr. It
    /// returns the slot just past the last one written.
    /// </summary>
    internal static datacomponent.Set** FillSetPointers(std.NativeHandle* list, datacomponent.Set** _Ptr, uint _Count, datacomponent.Set** _Val)
    {
        datacomponent.Set** _UFirst = _Ptr;
        uint _UCount = _Count;
        if (0u < _Count)
        {
            do
            {
                *(int*)_UFirst = *(int*)_Val;
                --_UCount;
                _UFirst = (datacomponent.Set**)((byte*)_UFirst + 4);
            }
            while (_UCount > 0u);
        }
        // The end is computed from _Count, not from the loop cursor. Example: _Count 3 returns
        // _Ptr + 12, and 0 writes nothing and returns _Ptr.
        return (datacomponent.Set**)((byte*)_Ptr + _Count * 4);
    }

    internal static std.BlockAllocatorView* GetBlockAllocatorView(std.BlockAllocatorView* view, std.SetPointerAllocator* _Al)
    {
        return view;
    }

    internal static std.SetPointerAllocator* GetBlockAllocatorRef(std.SetPointerAllocator* allocator)
    {
        return allocator;
    }

    internal static std.SetPointerAllocator* AssignBlockAllocator(std.SetPointerAllocator* allocator, std.SetPointerAllocator* other)
    {
        return allocator;
    }

    /// <summary>
    /// Builds a checked iterator at _Ptr inside the vector. _Ptr may equal last, so that the
    /// one-past-end position is accepted.
    /// </summary>
    internal static std.VectorDistance* InitIteratorFromVector(std.VectorDistance* iterator, npsopt.NpsOptName* _Ptr, std._Container_base* _Pvector)
    {
        *(int*)iterator = 0;
        // _Invalid_parameter_noinfo is called when the vector is null or when _Ptr falls outside
        // first..last inclusive.
        if (_Pvector == null || *(npsopt.NpsOptName**)((byte*)_Pvector + 4) > _Ptr || !(_Ptr <= *(npsopt.NpsOptName**)((byte*)_Pvector + 8)))
        {
            _invalid_parameter_noinfo();
        }
        *(std._Container_base**)iterator = _Pvector;
        *(npsopt.NpsOptName**)((byte*)iterator + 4) = _Ptr;
        return iterator;
    }

    internal static std.NameIterator* InitNullIteratorPair(std.NameIterator* iterator)
    {
        *(int*)iterator = 0;
        *(int*)((byte*)iterator + 4) = 0;
        return iterator;
    }

    /// <summary>
    /// Checked equality for this iterator type, using the same rule of a non-zero, matching
    /// container word before the positions at offset 4 are compared.
    /// </summary>
    internal static bool IsSameIteratorPair(std.NameIterator* iterator, std.NameIterator* _Right)
    {
        int container = *(int*)iterator;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }
        return *(int*)((byte*)iterator + 4) == *(int*)((byte*)_Right + 4);
    }

    /// <summary>
    /// Checked equality for map iterators. A zero or mismatched container word goes to
    /// _invalid_parameter_noinfo before the node words are compared.
    /// </summary>
    internal static bool MapIterEquals(std.NameVectorMap.const_iterator* iterator, std.NameVectorMap.const_iterator* _Right)
    {
        int container = *(int*)iterator;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }
        return *(int*)((byte*)iterator + 4) == *(int*)((byte*)_Right + 4);
    }

    /// <summary>
    /// Returns the node word held at offset 4 of the map iterator.
    /// </summary>
    internal static std.NameVectorTree._Node* GetMapIteratorNode(std.NameVectorMap.const_iterator* iterator)
    {
        return *(std.NameVectorTree._Node**)((byte*)iterator + 4);
    }

    /// <summary>
    /// The 4-byte name goes to offset 0, and the vector occupies the rest of the pair from offset
    /// 4.
    /// </summary>
    internal static std.NameVectorPair* MakePairVectorEntry(std.NameVectorPair* pair, npsopt.NpsOptName* _Val1, std.NameVector* _Val2)
    {
        *(int*)pair = *(int*)_Val1;
        // The vector half is copy-constructed through ConstructVectorCopy rather than copied byte for byte.
        ConstructVectorCopy((std.NameVector*)((byte*)pair + 4), _Val2);
        return pair;
    }

    /// <summary>
    /// Both overloads give the result the head node pointer from offset 4 of the map as its node
    /// word and the map as its container word.
    /// </summary>
    internal static std.MapContainer.PairValueZero* MakeMapIterator(std.MapContainer* map, std.MapContainer.PairValueZero* result)
    {
        *(int*)((byte*)result + 4) = *(int*)((byte*)map + 4);
        *(std.MapContainer**)result = map;
        return result;
    }

    internal static std.MapContainer.PairValue* MakeMapIterator(std.MapContainer* map, std.MapContainer.PairValue* result)
    {
        *(int*)((byte*)result + 4) = *(int*)((byte*)map + 4);
        *(std.MapContainer**)result = map;
        return result;
    }

    /// <summary>
    /// EraseAll runs first while the head is valid, and the head is freed after it. The head slot
    /// then holds 0, and the map has no head until InitMapHead installs one again.
    /// </summary>
    internal static void FreeMapWithHead(std.MapContainer* map)
    {
        EraseAll(map);
        delete(*(void**)((byte*)map + 4));
        *(int*)((byte*)map + 4) = 0;
    }

    internal static std.TagAllocatorView* GetTagAllocatorSelf(std.TagAllocatorView* view, std.EmptyTag* _Al)
    {
        return view;
    }

    /// <summary>
    /// Checked equality for type-name map iterators: the container words must be equal and
    /// non-zero, and then the node words at offset 4 are compared.
    /// </summary>
    internal static bool TypeNameMapIterEquals(std.TypeNameMap.const_iterator* iterator, std.TypeNameMap.const_iterator* _Right)
    {
        int container = *(int*)iterator;
        if (container == 0 || container != *(int*)_Right)
        {
            _invalid_parameter_noinfo();
        }
        return *(int*)((byte*)iterator + 4) == *(int*)((byte*)_Right + 4);
    }

    internal static std.TypeNameTree._Node* GetTypeNameMapIteratorNode(std.TypeNameMap.const_iterator* iterator)
    {
        return *(std.TypeNameTree._Node**)((byte*)iterator + 4);
    }

    /// <summary>
    /// The key's first word is copied into offset 0 of the pair, and the handle is placed at offset
    /// 4.
    /// </summary>
    internal static std.TypeNamePair* MakeComponentValuePair(std.TypeNamePair* pair, datacomponent.ComponentType* _Val1, std.ResourceHandle* _Val2)
    {
        *(int*)pair = *(int*)_Val1;
        // The handle half is copied through ConstructString rather than byte for byte.
        ConstructString((std.ResourceHandle*)((byte*)pair + 4), _Val2);
        return pair;
    }

    /// <summary>
    /// Only the single word at offset 0 is cleared. InitEmptyCursor does the same for a cursor.
    /// </summary>
    internal static std.HeadPointer* InitEmptyHeadPtr(std.HeadPointer* head)
    {
        *(int*)head = 0;
        return head;
    }

    internal static std.NodeCursor* InitEmptyCursor(std.NodeCursor* cursor)
    {
        *(int*)cursor = 0;
        return cursor;
    }

    internal static std.PendingList* InitEmptyPendingList(std.PendingList* list, std.SourceRef* _Parg, std.NativeRecordF* _Al)
    {
        return list;
    }

    internal static void DiscardNodeRef(std.LuLinkAllocator* allocator, std.LuNode._Node** _Ptr)
    {
    }

    internal static std.PairListScaffold* InitEmptyPairList(std.PairListScaffold* list, std.AllocatorRef* _Parg, std.AllocTag* _Al)
    {
        return list;
    }

    internal static void DiscardTreeNodeRef(std.CvLinkAllocator* allocator, std.CvNode._Node** _Ptr)
    {
    }

    /// <summary>
    /// For this node type, a nonzero byte at offset 45 marks the head node, which
    /// InitTypeNameMapHead sets to 1.
    /// </summary>
    internal static sbyte* GetNodeIsNilFlag(std.TypeNameTree._Node* _Pnode)
    {
        return (sbyte*)_Pnode + 45;
    }

    /// <summary>
    /// The link accessors map a node to its words at offsets 0, 4 and 8, and the value pair starts
    /// at offset 12.
    /// </summary>
    internal static std.TypeNameTree._Node** GetNodeParentSlot(std.TypeNameTree._Node* _Pnode)
    {
        return (std.TypeNameTree._Node**)_Pnode;
    }

    internal static std.TypeNameTree._Node** GetNodeLeftSlot(std.TypeNameTree._Node* _Pnode)
    {
        return (std.TypeNameTree._Node**)((byte*)_Pnode + 4);
    }

    internal static std.TypeNameTree._Node** GetNodeRightSlot(std.TypeNameTree._Node* _Pnode)
    {
        return (std.TypeNameTree._Node**)((byte*)_Pnode + 8);
    }

    internal static std.TypeNamePair* GetNodeValueRef(std.TypeNameTree._Node* _Pnode)
    {
        return (std.TypeNamePair*)((byte*)_Pnode + 12);
    }

    /// <summary>
    /// The element count lives in the word at offset 8 of the map. It is zeroed when the head is
    /// initialized.
    /// </summary>
    internal static uint GetTypeNameMapSize(std.TypeNameMap* set)
    {
        return (uint)(*(int*)((byte*)set + 8));
    }

    /// <summary>
    /// Returns the address of the head node's link word at offset 8, the one GetNodeRightSlot names
    /// for any node.
    /// </summary>
    internal static std.TypeNameTree._Node** GetTypeNameMapHeadSlot(std.TypeNameMap* set)
    {
        return (std.TypeNameTree._Node**)(*(byte**)((byte*)set + 4) + 8);
    }

    internal static std.SetPairScaffold* InitEmptyTypeNamePair(std.SetPairScaffold* pair, std.NodeRef* _Parg, std.TypeNameNodeAllocator* _Al)
    {
        return pair;
    }

    /// <summary>
    /// The key is the pair's first member at offset 0, so the pair pointer itself serves as a
    /// pointer to the key.
    /// </summary>
    internal static datacomponent.ComponentType* GetComponentTypeFromPair(std.TypeNamePair* _Val)
    {
        return (datacomponent.ComponentType*)_Val;
    }

    internal static void FreeTypeNameNode(std.OoHandle* allocator, std.TypeNameTree._Node* _Ptr, uint count)
    {
        delete((void*)_Ptr);
    }

    internal static void DiscardTypeNameNodeRef(std.OpHandle* allocator, std.TypeNameTree._Node** _Ptr)
    {
    }

    /// <summary>
    /// For name-vector nodes, the head flag byte is at offset 33. InitMapHeadNode sets it to 1.
    /// </summary>
    internal static sbyte* GetMapNodeIsNilFlag(std.NameVectorTree._Node* _Pnode)
    {
        return (sbyte*)_Pnode + 33;
    }

    /// <summary>
    /// Links at offsets 0, 4 and 8 and the value at offset 12, the same layout as the type-name
    /// nodes.
    /// </summary>
    internal static std.NameVectorTree._Node** GetMapNodeParentSlot(std.NameVectorTree._Node* _Pnode)
    {
        return (std.NameVectorTree._Node**)_Pnode;
    }

    internal static std.NameVectorTree._Node** GetMapNodeLeftSlot(std.NameVectorTree._Node* _Pnode)
    {
        return (std.NameVectorTree._Node**)((byte*)_Pnode + 4);
    }

    internal static std.NameVectorTree._Node** GetMapNodeRightSlot(std.NameVectorTree._Node* _Pnode)
    {
        return (std.NameVectorTree._Node**)((byte*)_Pnode + 8);
    }

    internal static std.NameVectorPair* GetMapNodeValueRef(std.NameVectorTree._Node* _Pnode)
    {
        return (std.NameVectorPair*)((byte*)_Pnode + 12);
    }

    /// <summary>
    /// The count is read from offset 8 of the map and converted to unsigned without a check.
    /// </summary>
    internal static uint GetMapSize(std.NameVectorMap* map)
    {
        return (uint)(*(int*)((byte*)map + 8));
    }

    /// <summary>
    /// Points at the head node's word at offset 8, the same slot GetMapNodeRightSlot returns for
    /// the head.
    /// </summary>
    internal static std.NameVectorTree._Node** GetMapHeadSlot(std.NameVectorMap* map)
    {
        return (std.NameVectorTree._Node**)(*(byte**)((byte*)map + 4) + 8);
    }
}
