using System;

namespace NpsOptimizer
{
    public class Table3D
    {
        unsafe private datacomponent.Table3D* pn;

        /// <summary>
        /// Stores the native pointer without copying; it must outlive this wrapper.
        /// </summary>
        public unsafe Table3D(datacomponent.Table3D* tabPtr)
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
