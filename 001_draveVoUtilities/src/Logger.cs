using System;
using System.Diagnostics;

namespace draveVo.Utilities
{
    /// <summary>
    /// Writes errors to the trace listeners; it never throws, so DocUtil can call it from any catch.
    /// </summary>
    public static class Logger
    {
        public static void Error(string tag, Exception ex)
        {
            try
            {
                Trace.WriteLine($"{DateTime.Now:yyyy-MM-dd HH:mm:ss} ERROR {tag}: {ex}");
            }
            catch
            {
            }
        }
    }
}
