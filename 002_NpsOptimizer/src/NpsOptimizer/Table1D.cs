using System;

namespace NpsOptimizer
{
    public class Table1D
    {
        unsafe private datacomponent.Table1D* pn;

        /// <summary>
        /// Stores the native pointer without copying; it must outlive this wrapper.
        /// </summary>
        public unsafe Table1D(datacomponent.Table1D* tabPtr)
        {
            pn = tabPtr;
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
