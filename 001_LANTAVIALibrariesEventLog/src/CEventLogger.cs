/*
 * Routes diagnostic messages from a static tracing API to a pluggable event-log back end,
 * filtering them by a level bitmask and collapsing consecutive duplicates. CTraceLog keeps one
 * lazily created shared instance that holds the attached CEventLog; its static Trace* methods
 * format the text and hand it to CEventLog.Print. Print asks its CEventRepeater whether the line
 * repeats the previous one, emits a "repeated" summary when a run of duplicates ends, and then
 * calls the subclass's Report if the level's bit is set in m_Level. CNtEventLog implements Report
 * on System.Diagnostics.EventLog after Create/Register has set up the source. AttachLog must run
 * before tracing; until then messages are formatted and dropped.
 */
namespace LANTAVIA.Libraries.EventLog {
	using System;
	using System.Diagnostics;
	using System.IO;
	
	/// <summary>
	/// Tracks the last message text and how many times in a row it arrived, so callers can drop
	/// repeats and later report how many there were.
	/// </summary>
	public class CEventRepeater {
		private bool		m_HandleIt = true;
		private string		m_Msg = String.Empty;
		private CEventLog.eLevel	m_Level;
		private int			m_Count;
		private CEventLog.eLevel	m_RLevel;
		private int			m_RCount;

		public enum eResult {erIgnore, erTrace, erRepeat};

		/// <summary>
		/// Example: A, A, A, B returns erTrace, erIgnore, erIgnore, erRepeat; on B, Level and Count
		/// expose A's level and 3, and B becomes the new tracked message with count 1.
		/// </summary>
		public eResult SetEvent (CEventLog.eLevel level, string msg) {
			eResult ret = eResult.erTrace;
			if (!m_HandleIt) { return ret; }
			// Only the text is compared; a same-text message at a different level still counts as
			// a repeat.
			if (m_Msg == msg) {
				m_Count++;
				return eResult.erIgnore;
			}
			// A count above 1 means the previous message had suppressed duplicates, so its level
			// and count are saved before being overwritten.
			if (m_Count > 1) {
				m_RLevel = m_Level;
				m_RCount = m_Count;
				ret = eResult.erRepeat;
			}
			m_Level = level;
			m_Msg = msg;
			m_Count = 1;
			return ret;
		}
		public CEventLog.eLevel	Level {
			get { return m_RLevel; } 
		}
		public int Count  {
			get  { return m_RCount; } 
		}
	}

	public abstract class CEventLog {
		/// <summary>
		/// Bit n stands for eLevel n; 255 with bit 0 cleared gives 254, every level except lgNone.
		/// </summary>
		public const long cEventLogAll = 255L & ~(1<<(int)(CEventLog.eLevel.lgNone));
		/// <summary>
		/// Bits 2 to 5 give 4+8+16+32 = 60: warning, error, critical and emergency.
		/// </summary>
		public const long cEventLogWarnError = (1<<(int)(CEventLog.eLevel.lgWarning))|(1<<(int)(CEventLog.eLevel.lgError))
		                                      |(1<<(int)(CEventLog.eLevel.lgCritical))|(1<<(int)(CEventLog.eLevel.lgEmerg)); 

		public enum eLevel {lgNone, lgInfo, lgWarning, lgError, lgCritical, lgEmerg, lgDebug, lgConsole}
		/// <summary>
		/// Each log instance has its own repeater, so duplicate tracking is per log, not global.
		/// </summary>
		private CEventRepeater		m_Repeater = new CEventRepeater();
		private string				m_ServerName;
		private string				m_SourceName;
        /// <summary>
        /// Level bitmask tested by Print and Printf; CTraceLog writes it directly when attaching or
        /// changing levels.
        /// </summary>
        protected internal long		m_Level;

        protected internal abstract int GetOsLevel (CEventLog.eLevel level);
		protected abstract void Report (int level, int eventId, string msg);

		protected internal void Print (CEventLog.eLevel level, int eventId, string line) {
			CEventRepeater.eResult repeat = m_Repeater.SetEvent (level, line);
			if (repeat == CEventRepeater.eResult.erIgnore) { return; }
			// The summary is written at the previous message's level with the current eventId, and
			// regardless of the mask; Count minus one is the number of suppressed copies.
			if (repeat == CEventRepeater.eResult.erRepeat) {
				CEventLog.eLevel lastLevel = m_Repeater.Level;
				int lastCount = m_Repeater.Count;
				string rep = String.Format ("Last Message repeated {0} times", lastCount-1);
				Report (GetOsLevel(lastLevel), eventId, rep);
			}
			// The mask is checked after the repeater, so filtered-out messages still end a run of
			// duplicates and become the tracked message.
			if ((m_Level & (1<<(int)(level))) != 0) {
				Report (GetOsLevel (level), eventId, line);
			}
		}

        /// <summary>
        /// Checking the mask first skips both formatting and the repeater for disabled levels.
        /// </summary>
        protected internal virtual void Printf (CEventLog.eLevel level, int eventId, string format, params object[] args) {
            if ((m_Level & (1L << (int)level)) != 0) {
                string msg = String.Format(format, args);
				Print (level, eventId, msg);
			}
		}
        protected internal virtual bool Register (string serverName, string sourceName) {
			m_ServerName = serverName;
			m_SourceName = sourceName;
			return true;
		}
        protected internal virtual void Deregister () { }
		public virtual void Clear () { }
		public virtual void Remove () { }

		/// <summary>
		/// Register failures are swallowed and true is returned in every case, so the result says
		/// nothing about success.
		/// </summary>
		public bool Create (string serverName, string sourceName) {
			try {
				Register (serverName, sourceName);
			} catch (Exception) { }
			return true;
		}
	}

	public class CTraceLog {
        private const int cMsgInfo = 1;
        private const int cMsgDebug = 2;
        private const int cMsgWarning = 3;
        private const int cMsgError = 4;
        private const int cMsgCritical = 5;
        private static CTraceLog m_TraceLog;
        private CEventLog m_EventLog;

        /// <summary>
        /// Lazily creates the shared instance on first access; it is never null afterwards until
        /// Destroy clears the field.
        /// </summary>
        private static CTraceLog Exemplar
        {
            get
            {
                if (m_TraceLog == null) {
                    m_TraceLog = new CTraceLog();
                }
                return m_TraceLog;
            }
        }

        /// <summary>
        /// The text is formatted before the null check, so format errors still surface with no log
        /// attached.
        /// </summary>
        private void Trace(CEventLog.eLevel level, int eventId, string format, params object[] args) {
            string line = String.Format (format, args);
            if (m_EventLog == null) { return; }
            m_EventLog.Print(level, eventId, line);
        }

		/// <summary>
		/// Keeps only the text after the last "at " in the stack trace. Example: "   at A.F()\n
		/// at B.G()" splits into "   ", "A.F()\n   ", "B.G()", leaving "B.G()".
		/// </summary>
		private static string ExceptionDescription (string customMsg, Exception ex) {
			string stackTrace = ex.StackTrace;
			stackTrace = stackTrace.Replace ("at ", "§");
			string[] temp = stackTrace.Split ('§');
			stackTrace = temp[temp.Length-1];
			
			// Slots are filled with Source, Message, TargetSite, the kept frame and the optional
			// prefixed custom message.
			string format = "Source: {0}.\n ExceptionType: {1}.\n TargetSite: {2}.\n Function: {3}{4}.";
			if (customMsg != string.Empty) {
				customMsg = " Message: " + customMsg;
			}
			return string.Format (format, ex.Source, ex.Message, ex.TargetSite, stackTrace, customMsg);
		}

        /// <summary>
        /// A null eventLog leaves any current log attached; the mask is stored on the log itself,
        /// and every exception is swallowed.
        /// </summary>
        public static void AttachLog(CEventLog eventLog, long levelMask, bool clearLog) {
			try {
				CTraceLog traceLog = Exemplar;
				if (eventLog != null) {
					traceLog.m_EventLog = eventLog;
					eventLog.m_Level = levelMask;
					if (clearLog) { eventLog.Clear(); }
				}
			} catch (Exception) { }
        }

        /// <summary>
        /// Uses the warning-and-above mask (60).
        /// </summary>
        public static void AttachLog(CEventLog eventLog, bool clearLog) {
            AttachLog(eventLog, CEventLog.cEventLogWarnError, clearLog);
        }

        /// <summary>
        /// Uses the all-levels mask (254) and never clears the log.
        /// </summary>
        public static void AttachLog(CEventLog eventLog) {
            AttachLog(eventLog, CEventLog.cEventLogAll, false);
        }

		/// <summary>
		/// Later Trace calls still format their text but write nothing.
		/// </summary>
		public static void DetachLog () {
            CTraceLog traceLog = Exemplar;
            traceLog.m_EventLog = null;
        }

        public static void SetLevel (long levelMask)
        {
            CEventLog eventLog = Exemplar.m_EventLog;
            if (eventLog != null) { 
				eventLog.m_Level = levelMask;
			}
        }

        /// <summary>
        /// Expects AttachLog to have set a log; the shared log is dereferenced without a null
        /// check.
        /// </summary>
        public static void AddLevel (CEventLog.eLevel level)
        {
            CEventLog eventLog = Exemplar.m_EventLog;
            eventLog.m_Level |= 1L<<(int)(level);
        }

        public static void DelLevel (CEventLog.eLevel level)
        {
            CEventLog eventLog = Exemplar.m_EventLog;
            // Clears the one bit for the level, leaving the rest of the mask unchanged.
            eventLog.m_Level &= ~(1<<((int)level));
        }

        public static void Trace(string format, params object[] args)
        {
            // The check cannot succeed; reading Exemplar is what makes sure m_TraceLog exists
            // before it is used on the next line.
            if (Exemplar == null) { return; }
            m_TraceLog.Trace(CEventLog.eLevel.lgInfo, cMsgInfo, format, args);
        }

        public static void TraceDebug(string format, params object[] args)
        {
            if (Exemplar == null) { return; }
            m_TraceLog.Trace(CEventLog.eLevel.lgDebug, cMsgDebug, format, args);
        }

        public static void TraceWarning(string format, params object[] args)
        {
            if (Exemplar == null) { return; }
            m_TraceLog.Trace(CEventLog.eLevel.lgWarning, cMsgWarning, format, args);
        }

        public static void TraceError(string format, params object[] args)
        {
            if (Exemplar == null) { return; }
            m_TraceLog.Trace(CEventLog.eLevel.lgError, cMsgError, format, args);
        }

        public static void TraceCriticalError(string format, params object[] args)
        {
            if (Exemplar == null) { return; } 
            m_TraceLog.Trace(CEventLog.eLevel.lgCritical, cMsgCritical, format, args);
        }

		/// <summary>
		/// Exception details always go out at error level with the error event id, as do the
		/// sibling overloads at their own levels.
		/// </summary>
		public static void TraceErrorException (string customMsg, Exception ex) {
			string description = ExceptionDescription (customMsg, ex);
			TraceError ("{0}", description);
		}

		public static void TraceErrorException (Exception ex) {
			TraceErrorException (string.Empty, ex);
		}

		public static void TraceDebugException (string customMsg, Exception ex) {
			string description = ExceptionDescription (customMsg, ex);
			TraceDebug ("{0}", description);
		}

		public static void TraceDebugException (Exception ex) {
			TraceDebugException (string.Empty, ex);
		}

		public static void TraceWarningException (string customMsg, Exception ex) {
			string description = ExceptionDescription (customMsg, ex);
			TraceWarning ("{0}", description);
		}

		public static void TraceWarningException (Exception ex) {
			TraceWarningException (string.Empty, ex);
		}

		public static void TraceCriticalErrorException (string customMsg, Exception ex) {
			string description = ExceptionDescription (customMsg, ex);
			TraceCriticalError ("{0}", description);
		}

		public static void TraceCriticalErrorException (Exception ex) {
			TraceCriticalErrorException (string.Empty, ex);
		}

        /// <summary>
        /// The attached log is not closed; the next access creates a fresh instance with no log
        /// attached, so tracing stops until AttachLog runs again.
        /// </summary>
        public static void Destroy()
        {
            m_TraceLog = null;
        }
    }

    public class CNtEventLog : CEventLog {
		private EventLog m_EventLog;
		private string m_LogName;
		/// <summary>
		/// Indexed by eLevel's numeric value; entries must stay in the enum's order.
		/// </summary>
		private EventLogEntryType[] m_Levels = {
				EventLogEntryType.SuccessAudit, // lgNone
				EventLogEntryType.Information, // lgInfo
				EventLogEntryType.Warning, 		// lgWarning
				EventLogEntryType.Error, 		// lgError
				EventLogEntryType.Error, 		// lgCritical
				EventLogEntryType.Error, 		// lgEmerg
				EventLogEntryType.Information, 	// lgDebug
				EventLogEntryType.SuccessAudit 	// lgConsole
						  };

        /// <summary>
        /// Closes any earlier EventLog, then makes at most two passes trying to make sure the
        /// source and log exist before opening an EventLog on them.
        /// </summary>
        protected internal override bool Register(string serverName, string sourceName) {
			if (m_EventLog != null) {
				Deregister();
			}
			string logName = sourceName;
			string message = string.Empty;
			int retries = 0;
			bool srcExists;
			while (retries <= 1) {
				srcExists = EventLog.SourceExists (sourceName, serverName);
				// The log is only treated as existing when the source exists on the server and
				// EventLog.Exists finds the log name.
				bool logExists = srcExists && EventLog.Exists (logName);
				try {
					if (!logExists) {
						EventSourceCreationData eventData = new EventSourceCreationData (sourceName, logName);
						eventData.MachineName = serverName;
						EventLog.CreateEventSource (eventData);
					}
				} catch (Exception ex) {
					if (ex is IOException) {
						// On rare occasions creating the event source raises an
						// IOException (e.g. "HRESULT 0x800700C0"); retry once on
						// the local machine.
						serverName = Environment.MachineName;
						// A second IOException ends the loop with retries at 2 and no fallback
						// message, keeping the local machine name.
						retries++;
						continue;
					} else {
						// Any other failure falls back to an empty log name; the source becomes
						// "Application" only when the requested source did not exist.
						message = string.Format ("Can not create log {0}, using application log instead", logName);
						if (!srcExists) {
							sourceName = "Application"; 
						}
						logName = string.Empty;
						break;
					}
				}
				break;
			}
			// The EventLog is built from whatever server, source and log name the loop left
			// behind.
			m_EventLog =  new EventLog();
			m_EventLog.MachineName = serverName;
			m_EventLog.Source =  sourceName;
			m_EventLog.Log = logName;
			m_LogName = logName;
			// Report runs only now, because it needs m_EventLog to be set.
			if (message != string.Empty) {
				Report (2, 0, message);
			}
			return true;
		}

        /// <summary>
        /// Exceptions, including those from a null m_EventLog, are swallowed; m_EventLog is only
        /// cleared when Close succeeds.
        /// </summary>
        protected internal override void Deregister() {
			try {
				m_EventLog.Close();
				m_EventLog = null;
			} catch (Exception) { }
		}

        /// <summary>
        /// Returns the mapped entry type as an int for Report to cast back; levels beyond the table
        /// give 3.
        /// </summary>
        protected internal override int GetOsLevel (CEventLog.eLevel level) {
			if ((int)level < m_Levels.Length) {
				return (int)m_Levels[(int)level];
			} 
			return 3;
		}

        /// <summary>
        /// Write failures are swallowed, so lost entries leave no trace.
        /// </summary>
        protected override void Report(int level, int eventId, string msg) {
			try {
				m_EventLog.WriteEntry (msg, (EventLogEntryType)level, eventId);
            } catch (Exception) {}
		}

		public override void Clear()
        {
            try
            {
                m_EventLog.Clear();
            }
            catch (Exception)
            {
            }
		}

		/// <summary>
		/// Deletes the whole log named at registration on the EventLog's machine, not just its
		/// entries; failures are ignored.
		/// </summary>
		public override void Remove()
        {
            try
            {
                EventLog.Delete(m_LogName, m_EventLog.MachineName);
            }
            catch (Exception)
            {
            }
		}
	}
}
