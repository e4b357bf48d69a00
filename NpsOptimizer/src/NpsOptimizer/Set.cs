using System;

namespace NpsOptimizer
{
    public class Set
    {
        unsafe private datacomponent.Set* pn;

        internal unsafe Set(datacomponent.Set* setPtr)
        {
            pn = setPtr;
        }

        /// <summary>
        /// Read straight from native memory on each call; pn must point to a live native set.
        /// </summary>
        public unsafe int numberOfMembers
        {
            get
            {
                return pn->numberOfMembers;
            }
        }

        /// <summary>Puts the set's own position back on its first member.</summary>
        public unsafe void reset()
        {
            NpsOpt.reset(pn);
        }

        public unsafe bool hasNext
        {
            get
            {
                return *(int*)((byte*)pn + 64) != *(int*)((byte*)NpsOpt.members(pn) + 4);
            }
        }

        /// <summary>The member at the set's position; the position moves on to the next one.</summary>
        public unsafe string next()
        {
            string member = Module1.ReadString((std.ResourceHandle*)(*(int*)((byte*)pn + 64) + 12));
            Module1.AdvanceTreeIterator((std.TreeBase.iterator*)((byte*)pn + 60));
            return member;
        }

        /// <summary>
        /// Prints ToString, which this class does not override.
        /// </summary>
        public void outputConsole()
        {
            Console.WriteLine(this.ToString());
        }
    }
}
