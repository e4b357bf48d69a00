/*
 * An exception for input file errors whose Message field and ToString return the given message
 * unchanged.
 */
namespace NpsOptimizer
{
    public class InputFileErrorException : System.Exception
    {
        public string Message;

        public InputFileErrorException(string msg) : base(msg)
        {
            Message = msg;
        }

        public override string ToString()
        {
            return Message;
        }
    }
}
