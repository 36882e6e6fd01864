// Example of the event-log library, run by Mono's C# shell (see README.md).
using System.Diagnostics;
using LANTAVIA.Libraries.EventLog;

CNtEventLog log = new CNtEventLog();
// The event source is registered on the local machine, named by "."; the loop at the end reads
// back the log of the same name.
bool created = log.Create(".", "TrendViewerExample");
CTraceLog.AttachLog(log, CEventLog.cEventLogAll, true);
CTraceLog.Trace("TrendViewer example started");
CTraceLog.TraceWarning("{0} curves without data", 3);
CTraceLog.TraceWarning("{0} curves without data", 3);
CTraceLog.TraceError("example finished");
CTraceLog.DetachLog();
// Prints type, instance id and message of each entry the trace calls left in the log.
foreach (EventLogEntry entry in new EventLog("TrendViewerExample").Entries)
    System.Console.WriteLine("{0,-12} {1}  {2}", entry.EntryType, entry.InstanceId, entry.Message);
