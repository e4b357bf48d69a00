using System;

namespace NpsOptimizer
{
    public class Table2D
    {
        unsafe private datacomponent.Table2D* pn;

        /// <summary>
        /// Stores the native pointer without copying; it must outlive this wrapper.
        /// </summary>
        public unsafe Table2D(datacomponent.Table2D* tabPtr)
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
