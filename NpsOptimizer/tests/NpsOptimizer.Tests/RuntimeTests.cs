/*
 * Exercises Module1's native string, vector and list helpers by building raw objects from
 * Module1.@new and checking their fields at fixed byte offsets. Strings and At lay out strings as
 * 28-byte slots in one block, and Vector and Items build and read name vectors whose element
 * buffer address sits at offset 4. The only state shared across tests is the static
 * invalidParameterReports counter, which the iterator test compares before and after.
 */
using Xunit;

/// <summary>The native helpers of Module1 on the runtime functions under them.</summary>
public unsafe class RuntimeTests
{
    /// <summary>
    /// Constructs an empty string in every slot, so the range helpers always write into initialized
    /// targets; a count of 4 asks for 112 bytes.
    /// </summary>
    private static std.ResourceHandle* Strings(int count)
    {
        var block = (std.ResourceHandle*)Module1.@new((uint)(28 * count));
        for (int i = 0; i < count; i++)
        {
            Module1.ConstructString(At(block, i));
        }
        return block;
    }

    private static std.ResourceHandle* At(std.ResourceHandle* block, int i)
    {
        // Slot i starts 28*i bytes in, so At(block, 4) is the end pointer one past a four-slot
        // block.
        return (std.ResourceHandle*)((byte*)block + 28 * i);
    }

    private static std.ResourceHandle* Text(string text)
    {
        std.ResourceHandle* s = Strings(1);
        Module1.AssignString(s, text);
        return s;
    }

    [Fact]
    public void StringsAreCopiedMovedAndDestroyedAcrossTheInlineLimit()
    {
        // shortText is 15 characters, the inline capacity the test reads at offset 24; longText is
        // 36, past it.
        string shortText = "fifteen chars!!", longText = "sixteen chars!!!" + new string('x', 20);
        std.ResourceHandle* block = Strings(4);

        // Slots 0 and 1 get the long text and slots 2 and 3 the short one.
        Module1.FillRange(block, At(block, 2), Text(longText));
        Module1.FillRange(At(block, 2), At(block, 4), Text(shortText));
        Assert.Equal(longText, Module1.ReadString(At(block, 1)));
        Assert.Equal(shortText, Module1.ReadString(At(block, 3)));
        Assert.Equal(15, *(int*)((byte*)At(block, 3) + 24));
        Assert.True(*(int*)((byte*)At(block, 1) + 24) >= longText.Length);
        // Filling a long string over a short one grows the copy's buffer past the inline one.
        Module1.FillRange(At(block, 3), At(block, 4), At(block, 0));
        Assert.Equal(longText, Module1.ReadString(At(block, 3)));

        // Elements 0..2 move back by one onto 1..3 (an overlapping range): each move swaps.
        Module1.FillRange(block, At(block, 1), Text("a"));
        // Moves source slots 0..2 so they end at slot 4. Before the call the slots hold "a", long,
        // short, long; afterward slots 1..3 hold "a", long, short, and the returned pointer is the
        // new first slot, slot 1.
        std.ResourceHandle* first = Module1.MoveBackwardRange(block, At(block, 3), At(block, 4));
        Assert.True(first == At(block, 1));
        Assert.Equal("a", Module1.ReadString(At(block, 1)));
        Assert.Equal(longText, Module1.ReadString(At(block, 2)));
        Assert.Equal(shortText, Module1.ReadString(At(block, 3)));

        // After destruction every slot reads size 0 at offset 20 and capacity 15 at offset 24, so
        // even the long strings return to the inline empty state.
        Module1.DestroyRange(block, At(block, 4), null);
        for (int i = 0; i < 4; i++)
        {
            Assert.Equal(0, *(int*)((byte*)At(block, i) + 20));
            Assert.Equal(15, *(int*)((byte*)At(block, i) + 24));
        }
    }

    private static std.NameVector* Vector(uint count, int value)
    {
        var vector = (std.NameVector*)Module1.@new(16);
        // The fill value is passed by address and read as one 4-byte element.
        Module1.InitVectorFilled(vector, count, (npsopt.NpsOptName*)&value);
        return vector;
    }

    private static int[] Items(std.NameVector* vector)
    {
        var items = new int[Module1.GetVectorSize(vector)];
        for (int i = 0; i < items.Length; i++)
        {
            // The buffer address at offset 4 is read as a 32-bit int, and elements are 4 bytes
            // apart.
            items[i] = *(int*)(*(int*)((byte*)vector + 4) + 4 * i);
        }
        return items;
    }

    [Fact]
    public void AssignVectorShrinksFillsCapacityOrReallocates()
    {
        std.NameVector* target = Vector(5, 1);
        // Saved to show that the four-element assignment keeps the same buffer.
        int buffer = *(int*)((byte*)target + 4);

        // Three elements fit in capacity 5, so the capacity stays 5.
        Module1.AssignVector(target, Vector(3, 2));
        Assert.Equal(new[] { 2, 2, 2 }, Items(target));
        Assert.Equal(5u, Module1.GetVectorCapacity(target));

        Module1.AssignVector(target, Vector(4, 3));
        Assert.Equal(new[] { 3, 3, 3, 3 }, Items(target));
        Assert.Equal(buffer, *(int*)((byte*)target + 4));

        // Seven elements exceed capacity 5, so the vector reallocates and the capacity becomes
        // exactly 7.
        Module1.AssignVector(target, Vector(7, 4));
        Assert.Equal(new[] { 4, 4, 4, 4, 4, 4, 4 }, Items(target));
        Assert.Equal(7u, Module1.GetVectorCapacity(target));

        Module1.AssignVector(target, Vector(0, 0));
        Assert.Empty(Items(target));
    }

    [Fact]
    public void IteratorsOfDifferentContainersReachTheInvalidParameterReport()
    {
        // a and c share their first int and differ in the second, while b differs from a in the
        // first. The pair a,c compares unequal with no report, and only a,b adds one.
        int[] a = { 1, 100 }, b = { 2, 100 }, c = { 1, 200 };
        int before = Module1.invalidParameterReports;
        fixed (int* left = a, other = b, sameOwner = c)
        {
            Assert.True(Module1.IsSameIteratorPair((std.NameIterator*)left, (std.NameIterator*)left));
            Assert.Equal(before, Module1.invalidParameterReports);
            Assert.False(Module1.IsSameIteratorPair((std.NameIterator*)left, (std.NameIterator*)sameOwner));
            Assert.Equal(before, Module1.invalidParameterReports);
            // The result is ignored, since only the counter rise after the fixed block is checked.
            Module1.IsSameIteratorPair((std.NameIterator*)left, (std.NameIterator*)other);
        }
        Assert.Equal(before + 1, Module1.invalidParameterReports);
    }

    [Fact]
    public void CopyAssignRebuildsTheListInABufferOfItsOwn()
    {
        var source = (std.NativeHandle*)Module1.@new(16);
        Module1.ReserveList(source, 2);
        // ReserveList leaves the buffer start at offset 4; writing the end at offset 8 marks two
        // slots as used.
        int* slots = (int*)*(int*)((byte*)source + 4);
        slots[0] = 0x1234;
        slots[1] = 0x5678;
        *(int*)((byte*)source + 8) = (int)(slots + 2);

        var target = (std.NativeHandle*)Module1.@new(16);
        std.NativeHandle.CopyAssign(target, source);
        int* copied = (int*)*(int*)((byte*)target + 4);
        // The copy must own a separate buffer holding both values, with its end at offset 8 two
        // slots past its start and a capacity of 2.
        Assert.True(copied != slots);
        Assert.Equal(new[] { 0x1234, 0x5678 }, new[] { copied[0], copied[1] });
        Assert.Equal((int)(copied + 2), *(int*)((byte*)target + 8));
        Assert.Equal(2u, Module1.GetListCapacity(target));
    }
}
