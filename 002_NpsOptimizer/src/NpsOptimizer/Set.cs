using System;

namespace NpsOptimizer
{
    public class Set
    {
        unsafe private datacomponent.Set* pn;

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

        /// <summary>
        /// Prints ToString, which this class does not override.
        /// </summary>
        public void outputConsole()
        {
            Console.WriteLine(this.ToString());
        }
    }
}
