/*
 * Tests the static trace log end to end: each test gives a uniquely named CNtEventLog source to
 * CTraceLog, writes through the trace methods and reads the entries back with
 * System.Diagnostics.EventLog. The level mask, the dropping of repeats, clearing and removal are
 * checked the same way. The constructor points Mono's event log at local files in a temp folder,
 * and Dispose detaches and removes the log, so no test sees another's entries.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using LANTAVIA.Libraries.EventLog;
using Xunit;

namespace TrendViewer.Tests.EventLog
{
    // CTraceLog is a static singleton: each test attaches its own log and detaches it again.
    public class CTraceLogTests : IDisposable
    {
        /// <summary>
        /// Eight hex digits of a new Guid give each test its own source, since xUnit builds a new
        /// instance for every test.
        /// </summary>
        private readonly string m_Source = "TvTest" + Guid.NewGuid().ToString("N").Substring(0, 8);
        private readonly CNtEventLog m_Log = new CNtEventLog();

        public CTraceLogTests()
        {
            string folder = Path.Combine(Path.GetTempPath(), "tv-eventlog");
            Directory.CreateDirectory(folder);
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" + folder);
            m_Log.Create(".", m_Source);
        }

        public void Dispose()
        {
            CTraceLog.DetachLog();
            m_Log.Remove();
        }

        /// <summary>
        /// Opens the log under the source's name; the asserts rely on the entries coming back in
        /// writing order.
        /// </summary>
        private EventLogEntry[] Entries()
        {
            using (var log = new System.Diagnostics.EventLog(m_Source))
            {
                return log.Entries.Cast<EventLogEntry>().ToArray();
            }
        }

        [Fact]
        public void EachTraceFormWritesItsEntryTypeAndEventId()
        {
            CTraceLog.AttachLog(m_Log);
            CTraceLog.Trace("info {0}", 1);
            CTraceLog.TraceDebug("debug");
            CTraceLog.TraceWarning("warning");
            CTraceLog.TraceError("error");
            CTraceLog.TraceCriticalError("critical");
            var e = Entries();
            Assert.Equal(new[] { "info 1", "debug", "warning", "error", "critical" }, e.Select(x => x.Message));
            // Event ids run 1 to 5 in the order info, debug, warning, error, critical; debug is
            // written as Information and critical as Error.
            Assert.Equal(new long[] { 1, 2, 3, 4, 5 }, e.Select(x => x.InstanceId));
            Assert.Equal(new[] { EventLogEntryType.Information, EventLogEntryType.Information, EventLogEntryType.Warning,
                                 EventLogEntryType.Error, EventLogEntryType.Error }, e.Select(x => x.EntryType).ToArray());
        }

        [Fact]
        public void ExceptionFormsDescribeTheException()
        {
            CTraceLog.AttachLog(m_Log);
            try { throw new InvalidOperationException("boom"); }
            catch (Exception ex)
            {
                CTraceLog.TraceErrorException("while testing", ex);
                CTraceLog.TraceWarningException(ex);
            }
            var e = Entries();
            Assert.Equal(2, e.Length);
            // The error form puts the exception's message after ExceptionType and the caller's
            // text on a Message line; the warning form has no Message line.
            Assert.Contains("ExceptionType: boom.", e[0].Message);
            Assert.Contains("Message: while testing", e[0].Message);
            Assert.Equal(EventLogEntryType.Error, e[0].EntryType);
            Assert.Equal(EventLogEntryType.Warning, e[1].EntryType);
            Assert.DoesNotContain("Message:", e[1].Message);

            // braces in the exception's text are written as they stand
            try { throw new InvalidOperationException("{0} {x}"); }
            catch (Exception ex) { CTraceLog.TraceErrorException("in {curly} braces", ex); }
            Assert.Contains("Message: in {curly} braces", Entries()[2].Message);
        }

        [Fact]
        public void LevelMaskDecidesWhatIsWritten()
        {
            CTraceLog.AttachLog(m_Log, false);   // warnings and errors only
            CTraceLog.Trace("masked info");
            CTraceLog.TraceWarning("kept warning");
            CTraceLog.AddLevel(CEventLog.eLevel.lgInfo);
            CTraceLog.Trace("added info");
            CTraceLog.DelLevel(CEventLog.eLevel.lgWarning);
            CTraceLog.TraceWarning("deleted warning");
            CTraceLog.SetLevel(CEventLog.cEventLogAll);
            CTraceLog.TraceDebug("all debug");
            Assert.Equal(new[] { "kept warning", "added info", "all debug" }, Entries().Select(x => x.Message));
        }

        [Fact]
        public void RepeatIsDroppedAndCountedLater()
        {
            CTraceLog.AttachLog(m_Log);
            CTraceLog.Trace("same");
            CTraceLog.Trace("same");
            CTraceLog.Trace("same");
            CTraceLog.Trace("other");
            // Of three "same" in a row the first is written and two are dropped; the count of 2 is
            // written only when "other" arrives, just ahead of it.
            Assert.Equal(new[] { "same", "Last Message repeated 2 times", "other" }, Entries().Select(x => x.Message));
        }

        [Fact]
        public void NothingIsWrittenWithoutAnAttachedLog()
        {
            CTraceLog.AttachLog(m_Log);
            CTraceLog.DetachLog();
            CTraceLog.TraceError("lost");
            // After DetachLog, and again after Destroy, tracing writes nothing and does not throw.
            CTraceLog.Destroy();
            CTraceLog.TraceError("lost too");
            Assert.Empty(Entries());
        }

        [Fact]
        public void ClearEmptiesAndRemoveDeletesTheLog()
        {
            CTraceLog.AttachLog(m_Log);
            CTraceLog.Trace("one");
            // A third argument of true empties the log on attaching, so the "one" written before
            // is gone.
            CTraceLog.AttachLog(m_Log, CEventLog.cEventLogAll, true);
            Assert.Empty(Entries());
            m_Log.Remove();
            Assert.False(System.Diagnostics.EventLog.SourceExists(m_Source));

            // a log that could not be created falls back to the application log, which stays
            var fallback = new CNtEventLog();
            fallback.Create(".", string.Empty);
            fallback.Remove();
            Assert.True(System.Diagnostics.EventLog.Exists("Application"));
        }
    }
}
