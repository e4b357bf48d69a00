/*
 * Wraps a native three-dimensional table, naming the sets for its X, Y and Z members and looking
 * up cell text in the table's map.
 */
using System;

namespace NpsOptimizer
{
    public class Table3D
    {
        unsafe private datacomponent.Table3D* pn;

        public unsafe Table3D(datacomponent.Table3D* tabPtr)
        {
            pn = tabPtr;
        }

        public unsafe string nameOfSetX
        {
            get { return NpsOpt.nameOf((int)Module1.GetFirstSet(pn)); }
        }

        public unsafe string nameOfSetY
        {
            get { return NpsOpt.nameOf((int)Module1.GetSecondSet(pn)); }
        }

        public unsafe string nameOfSetZ
        {
            get { return NpsOpt.nameOf((int)Module1.GetThirdSet(pn)); }
        }

        public unsafe string getValue(string x, string y, string z)
        {
            // Members are joined in X, Y, Z order with single spaces, so "a", "b" and "c" give the
            // key "a b c".
            return NpsOpt.valueOf((std.TreeMap*)((byte*)pn + 68), x + " " + y + " " + z);
        }

        public void outputConsole()
        {
            Console.WriteLine(this.ToString());
        }
    }
}
