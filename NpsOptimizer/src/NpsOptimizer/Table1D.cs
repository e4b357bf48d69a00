/*
 * Wraps a native one-dimensional table, naming the set that indexes it and looking up cell text by
 * member in the table's map.
 */
using System;

namespace NpsOptimizer
{
    public class Table1D
    {
        unsafe private datacomponent.Table1D* pn;

        public unsafe Table1D(datacomponent.Table1D* tabPtr)
        {
            pn = tabPtr;
        }

        public unsafe string nameOfSet
        {
            get { return NpsOpt.nameOf(*(int*)((byte*)pn + 48)); }
        }

        /// <summary>The cell's text: a number, "*", or "^" where no data was entered.</summary>
        public unsafe string getValue(string x)
        {
            // The member name alone is the key; the other tables join several members with spaces.
            return NpsOpt.valueOf((std.TreeMap*)((byte*)pn + 52), x);
        }

        public void outputConsole()
        {
            Console.WriteLine(this.ToString());
        }
    }
}
