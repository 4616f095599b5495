// Stand-in for outside code: the logging library the session helper calls is not to be had
// here. Only the member that helper calls is given: Error writes a time-stamped line to stderr.
using System;

namespace ICSharpCode.Core
{
    public static class LoggingService
    {
        public static void Error(string message)
        {
            Console.Error.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") + " ERROR " + message);
        }
    }
}
