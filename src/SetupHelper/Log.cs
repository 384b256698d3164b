using System;
using System.Diagnostics;

namespace SetupHelper
{
    /// <summary>
    /// Writes the helper's entries to the Application event log under the source "SetupHelper".
    /// Logging never throws: an entry that cannot be written is dropped and the task goes on.
    /// </summary>
    internal static class Log
    {
        private const string EventSource = "SetupHelper";
        private const string EventLogName = "Application";

        /// <summary>
        /// Registers the event source once; creating an existing source would throw, so it is
        /// checked first. Without the rights to register it, entries are still attempted.
        /// </summary>
        internal static void CreateEventSource()
        {
            try
            {
                if (!EventLog.SourceExists(EventSource))
                {
                    EventLog.CreateEventSource(EventSource, EventLogName);
                }
            }
            catch (Exception)
            {
            }
        }

        internal static void LogEntry(Exception ex)
        {
            LogEntry(ex.ToString(), EventLogEntryType.Error);
        }

        internal static void LogEntry(string message)
        {
            LogEntry(message, EventLogEntryType.Information);
        }

        internal static void LogEntry(string message, EventLogEntryType entryType)
        {
            try
            {
                EventLog.WriteEntry(EventSource, message, entryType);
            }
            catch (Exception)
            {
            }
        }
    }
}
