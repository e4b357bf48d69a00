/*
 * Wraps a native two-dimensional table, naming the sets for its X and Y members and looking up
 * cell text in the table's map.
 */
using System;

namespace NpsOptimizer
{
    public class Table2D
    {
        unsafe private datacomponent.Table2D* pn;

        public unsafe Table2D(datacomponent.Table2D* tabPtr)
        {
            pn = tabPtr;
        }

        public unsafe string nameOfSetX
        {
            get { return NpsOpt.nameOf((int)Module1.GetTable2DFirstSet(pn)); }
        }

        public unsafe string nameOfSetY
        {
            get { return NpsOpt.nameOf((int)Module1.GetTable2DSecondSet(pn)); }
        }

        public unsafe string getValue(string x, string y)
        {
            // The key is x and y joined by one space, so x "a" with y "b" looks up "a b".
            return NpsOpt.valueOf((std.TreeMap*)((byte*)pn + 60), x + " " + y);
        }

        public void outputConsole()
        {
            Console.WriteLine(this.ToString());
        }
    }
}
