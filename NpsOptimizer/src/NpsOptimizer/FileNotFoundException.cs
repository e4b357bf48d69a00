/*
 * An exception for a missing file; its Message field and ToString both give "File Not Found: "
 * followed by the given file name.
 */
namespace NpsOptimizer
{
    public class FileNotFoundException : System.Exception
    {
        public string Message;

        public FileNotFoundException(string fileName) : base("File Not Found: " + fileName)
        {
            fileName = "File Not Found: " + fileName;
            Message = fileName;
        }

        public override string ToString()
        {
            return Message;
        }
    }
}
