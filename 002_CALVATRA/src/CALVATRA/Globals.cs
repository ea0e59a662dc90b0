/*
 * Collects shared application state in static fields and writes diagnostic lines to one shared
 * StreamWriter, ErrorLogStream. Each Log...ToErrorLog method does nothing unless LogErrors is set.
 * Otherwise it builds a comma-separated line that starts with NowString, puts "Nothing" wherever
 * reading an argument throws, appends ThreadString when LogThreadInfo is set, and writes only if
 * the stream is non-null and ErrorLogStreamMutex is acquired within 100 ms. While ErrorLogStream
 * is null, entries are built and then dropped. The remaining helpers convert an unsigned Unix time
 * or a Color to other forms and take single entries out of a settings Hashtable, removing them as
 * they go.
 */
using Microsoft.Win32;
using System;
using System.Collections;
using System.Windows.Forms;
using System.IO;
using System.Diagnostics;
using System.Security.Principal;
using System.Threading;
using System.Drawing;
using CALVATRA;

namespace CALVATRA
{
    public partial class Globals
    {
        /// <summary>
        /// Folder prefix for MessMessage, which joins it to the file name with a single backslash.
        /// </summary>
        public static string LogPath;
        public static string InitPath;
        public static Form MainWindow;
        /// <summary>
        /// Shared writer for every Log...ToErrorLog method; while it is null, each entry's text is
        /// still built but then silently discarded.
        /// </summary>
        public static StreamWriter ErrorLogStream;
        /// <summary>
        /// Serializes writes to ErrorLogStream across threads. A Mutex is owned by the thread that
        /// acquired it, so every WaitOne here is paired with ReleaseMutex on the same thread.
        /// Writers wait at most 100 ms; on timeout the entry is dropped rather than blocking the
        /// caller.
        /// </summary>
        public static Mutex ErrorLogStreamMutex = new Mutex();
        /// <summary>
        /// Master switch: when false, every Log...ToErrorLog method returns before building any
        /// text. The more specific flags below are not read by these logging methods.
        /// </summary>
        public static bool LogErrors;
        public static bool LogExceptions = true;
        public static bool LogFrameUpdates;
        public static bool LogThreadInfo;
        public static bool LogCameraFunctionCalls;
        public static bool LogReturnsFromCameraFunctionCalls;
        public static bool LogMonitorWaits;
        public static bool LogMutexWaits;
        public static bool LogReaderWriterLockWaits;
        public static bool LogMainFormEvents;
        public static bool ShowDialogOnError;
        /// <summary>
        /// When true, each writer flushes ErrorLogStream after its entry while still holding the
        /// mutex, so entries reach the file at once at the cost of a disk write per entry. When
        /// false, they stay in the writer's buffer until it flushes or closes.
        /// </summary>
        public static bool FlushLog;
        public static int OORFileVerNum;

        public static string LogDateTimeFormat
        {
            get
            {
                // Custom pattern of two-digit year, month, day, 24-hour time and milliseconds,
                // ordered from the largest unit down, so log lines sort by time within one
                // century. In .NET custom formats, '/' and ':' are replaced by the current
                // culture's date and time separators, so the printed characters can differ between
                // machines.
                string res = "yy/MM/dd HH:mm:ss.fff";

                return res;
            }
        }

        public static string NowString
        {
            get
            {
                // Uses local time, not UTC, so timestamps can jump backward or forward around a
                // daylight-saving change.
                DateTime now = DateTime.Now;
                string res = now.ToString(LogDateTimeFormat);
                
                return res;
            }
        }

        /// <summary>
        /// Describes the calling thread for the log: its name, or "Nothing" when it has none, its
        /// managed id and whether it is a background thread.
        /// </summary>
        public static string ThreadString
        {
            get
            {
                Thread thread = Thread.CurrentThread;
                string res = "Thread: " + (thread.Name == null ? "Nothing" : thread.Name) +
                    ", ThreadId: " + thread.ManagedThreadId.ToString() +
                    ", Background: " + thread.IsBackground.ToString();

                return res;
            }
        }

        public static string[] Get1394Devices()
        {
            return null;
        }

        /// <summary>
        /// Writes a header line with the time, ex.ToString(), the sender and the calling function.
        /// After it comes one line per exception in the InnerException chain, starting with ex
        /// itself. All lines are first gathered in a list and then written under a single hold of
        /// the mutex, so another thread's entry cannot land between them. Example: an exception
        /// with one inner exception yields three lines: header, outer, inner.
        /// </summary>
        public static void LogExceptionToErrorLog(Exception ex, object classInstance, string function)
        {
            string exceptionString;
            Exception tex;
            IEnumerator iter;
            ArrayList all = new ArrayList();

            if (LogErrors == true)
            {
                exceptionString = NowString + ", Exception: ";
                try
                {
                    // A null ex throws NullReferenceException here and is recorded as "Nothing".
                    // The loop below then writes no chain lines, because tex starts as null.
                    exceptionString = exceptionString + ex.ToString();
                }
                catch
                {
                    exceptionString = exceptionString + "Nothing";
                }
                exceptionString = exceptionString + ", Sender: ";
                try
                {
                    exceptionString = exceptionString + classInstance.ToString();
                }
                catch
                {
                    exceptionString = exceptionString + "Nothing";
                }
                exceptionString = exceptionString + ", Function: ";
                try
                {
                    // Concatenating a null string does not throw in C#, so a null function gives
                    // an empty field rather than "Nothing"; the same holds for every string
                    // argument in the methods below. Only calling ToString on a null object
                    // reaches these catch blocks.
                    exceptionString = exceptionString + function;
                }
                catch
                {
                    exceptionString = exceptionString + "Nothing";
                }
                // Thread text is added to the header line only, not to the per-exception lines.
                if (LogThreadInfo == true)
                    exceptionString = exceptionString + ", " + ThreadString;
                all.Add(exceptionString);
                tex = ex;
                // Walks from ex inward until InnerException is null. Exception.ToString already
                // includes inner exceptions and the stack trace, so the same text reappears in
                // later lines. Source and StackTrace are null for an exception that was never
                // thrown, hence the "Nothing" fallbacks.
                while (tex != null)
                {
                    try
                    {
                        exceptionString = tex.ToString();
                        exceptionString = exceptionString + ", Source: ";
                        if (tex.Source != null)
                            exceptionString = exceptionString + tex.Source;
                        else
                            exceptionString = exceptionString + "Nothing";
                        exceptionString = exceptionString + ", StackTrace: ";
                        if (tex.StackTrace != null)
                            exceptionString = exceptionString + tex.StackTrace;
                        else
                            exceptionString = exceptionString + "Nothing";
                        all.Add(exceptionString);
                    }
                    catch { }
                    tex = tex.InnerException;
                }
                // Takes the enumerator before locking. The do/while writes each collected line in
                // order, exactly like a foreach over the list.
                iter = all.GetEnumerator();
                // Short-circuit order matters: the mutex is requested only when a stream exists,
                // so a null stream never leaves the mutex owned. If WaitOne times out after 100
                // ms, the whole entry is lost without any report.
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    if (iter.MoveNext())
                    {
                        do
                        {
                            ErrorLogStream.WriteLine(iter.Current);
                        }
                        while (iter.MoveNext());
                    }
                    // StreamWriter is not thread-safe, so the flush also happens while the mutex
                    // is held.
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Records a call into functionCalled made from function on classInstance, as one line:
        /// time, "Function call to" and the name, Sender, Function, then ThreadString if
        /// LogThreadInfo is set. Only LogErrors gates it.
        /// </summary>
        public static void LogFunctionCallToErrorLog(string functionCalled, object classInstance, string function)
        {
            string functionString;

            if (LogErrors == true)
            {
                functionString = NowString + ", Function call to ";
                try
                {
                    functionString = functionString + functionCalled;
                }
                catch
                {
                    functionString = functionString + "Nothing";
                }
                functionString = functionString + ", Sender: ";
                try
                {
                    // A null classInstance throws here, and the field becomes "Nothing".
                    functionString = functionString + classInstance.ToString();
                }
                catch
                {
                    functionString = functionString + "Nothing";
                }
                functionString = functionString + ", Function: ";
                try
                {
                    functionString = functionString + function;
                }
                catch
                {
                    functionString = functionString + "Nothing";
                }
                if (LogThreadInfo == true)
                    functionString = functionString + ", " + ThreadString;
                // The line is written only if the stream exists and the mutex is obtained within
                // 100 ms; otherwise it is dropped, as in every other writer here.
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(functionString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Counterpart of LogFunctionCallToErrorLog for the return. The caller passes the result
        /// already formatted as a string, and it is placed after "with result". A null result
        /// leaves that field empty instead of "Nothing".
        /// </summary>
        public static void LogFunctionReturnToErrorLog(string functionCalled, string result, object classInstance, string function)
        {
            string functionString;

            if (LogErrors == true)
            {
                functionString = NowString + ", Function return from ";
                try
                {
                    functionString = functionString + functionCalled;
                }
                catch
                {
                    functionString = functionString + "Nothing";
                }
                functionString = functionString + " with result ";
                try
                {
                    functionString = functionString + result;
                }
                catch
                {
                    functionString = functionString + "Nothing";
                }
                functionString = functionString + ", Sender: ";
                try
                {
                    functionString = functionString + classInstance.ToString();
                }
                catch
                {
                    functionString = functionString + "Nothing";
                }
                functionString = functionString + ", Function: ";
                try
                {
                    functionString = functionString + function;
                }
                catch
                {
                    functionString = functionString + "Nothing";
                }
                if (LogThreadInfo == true)
                    functionString = functionString + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(functionString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Logged before a wait on a Monitor starts. Together with LogMonitorEnteredToErrorLog and
        /// LogMonitorExitToErrorLog, the three timestamps show how long a thread waited for the
        /// lock and how long it held it.
        /// </summary>
        public static void LogMonitorWaitToErrorLog(object obj, object classInstance, string function)
        {
            string monitorString;

            if (LogErrors == true)
            {
                monitorString = NowString + ", Beginning wait for Monitor on ";
                try
                {
                    // For a plain object used as a lock, ToString returns the type name, so
                    // different lock objects of one type print identically. A null obj becomes
                    // "Nothing".
                    monitorString = monitorString + obj.ToString();
                }
                catch
                {
                    monitorString = monitorString + "Nothing";
                }
                monitorString = monitorString + ", Sender: ";
                try
                {
                    monitorString = monitorString + classInstance.ToString();
                }
                catch
                {
                    monitorString = monitorString + "Nothing";
                }
                monitorString = monitorString + ", Function: ";
                try
                {
                    monitorString = monitorString + function;
                }
                catch
                {
                    monitorString = monitorString + "Nothing";
                }
                if (LogThreadInfo == true)
                    monitorString = monitorString + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(monitorString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Same layout as the wait line but marks that the Monitor was entered. The gap between the
        /// two timestamps is the wait time, at the millisecond precision of LogDateTimeFormat.
        /// </summary>
        public static void LogMonitorEnteredToErrorLog(object obj, object classInstance, string function)
        {
            string monitorString;

            if (LogErrors == true)
            {
                monitorString = NowString + ", Entered Monitor on ";
                try
                {
                    monitorString = monitorString + obj.ToString();
                }
                catch
                {
                    monitorString = monitorString + "Nothing";
                }
                monitorString = monitorString + ", Sender: ";
                try
                {
                    monitorString = monitorString + classInstance.ToString();
                }
                catch
                {
                    monitorString = monitorString + "Nothing";
                }
                monitorString = monitorString + ", Function: ";
                try
                {
                    monitorString = monitorString + function;
                }
                catch
                {
                    monitorString = monitorString + "Nothing";
                }
                if (LogThreadInfo == true)
                    monitorString = monitorString + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(monitorString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Marks leaving the Monitor; the gap from the matching entered line is the time the lock
        /// was held.
        /// </summary>
        public static void LogMonitorExitToErrorLog(object obj, object classInstance, string function)
        {
            string monitorString;

            if (LogErrors == true)
            {
                monitorString = NowString + ", Exited Monitor on ";
                try
                {
                    monitorString = monitorString + obj.ToString();
                }
                catch
                {
                    monitorString = monitorString + "Nothing";
                }
                monitorString = monitorString + ", Sender: ";
                try
                {
                    monitorString = monitorString + classInstance.ToString();
                }
                catch
                {
                    monitorString = monitorString + "Nothing";
                }
                monitorString = monitorString + ", Function: ";
                try
                {
                    monitorString = monitorString + function;
                }
                catch
                {
                    monitorString = monitorString + "Nothing";
                }
                if (LogThreadInfo == true)
                    monitorString = monitorString + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(monitorString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Unlike the Monitor methods, this identifies the mutex by a name string the caller
        /// supplies. A null name gives an empty field.
        /// </summary>
        public static void LogMutexWaitToErrorLog(string mutexName, object classInstance, string function)
        {
            string mutexString;

            if (LogErrors == true)
            {
                mutexString = NowString + ", Beginning wait for Mutex ";
                try
                {
                    mutexString = mutexString + mutexName;
                }
                catch
                {
                    mutexString = mutexString + "Nothing";
                }
                mutexString = mutexString + ", Sender: ";
                try
                {
                    mutexString = mutexString + classInstance.ToString();
                }
                catch
                {
                    mutexString = mutexString + "Nothing";
                }
                mutexString = mutexString + ", Function: ";
                try
                {
                    mutexString = mutexString + function;
                }
                catch
                {
                    mutexString = mutexString + "Nothing";
                }
                if (LogThreadInfo == true)
                    mutexString = mutexString + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(mutexString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Release counterpart of LogMutexWaitToErrorLog. The two lines can be matched only by that
        /// name and, when LogThreadInfo is set, by the thread text.
        /// </summary>
        public static void LogReleaseMutexToErrorLog(string mutexName, object classInstance, string function)
        {
            string mutexString;

            if (LogErrors == true)
            {
                mutexString = NowString + ", Released Mutex ";
                try
                {
                    mutexString = mutexString + mutexName;
                }
                catch
                {
                    mutexString = mutexString + "Nothing";
                }
                mutexString = mutexString + ", Sender: ";
                try
                {
                    mutexString = mutexString + classInstance.ToString();
                }
                catch
                {
                    mutexString = mutexString + "Nothing";
                }
                mutexString = mutexString + ", Function: ";
                try
                {
                    mutexString = mutexString + function;
                }
                catch
                {
                    mutexString = mutexString + "Nothing";
                }
                if (LogThreadInfo == true)
                    mutexString = mutexString + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(mutexString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Logged when a reader lock is requested. lock_ is a label chosen by the caller, and
        /// LogReleaseReaderLockToErrorLog writes the matching release line.
        /// </summary>
        public static void LogReaderLockRequestToErrorLog(string lock_, object classInstance, string function)
        {
            string lockString;

            if (LogErrors == true)
            {
                lockString = NowString + ", Requesting ReaderLock ";
                try
                {
                    lockString = lockString + lock_;
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                lockString = lockString + ", Sender: ";
                try
                {
                    lockString = lockString + classInstance.ToString();
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                lockString = lockString + ", Function: ";
                try
                {
                    lockString = lockString + function;
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                if (LogThreadInfo == true)
                    lockString = lockString + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(lockString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Release line for a reader lock; it pairs with the request line through the same lock_
        /// label.
        /// </summary>
        public static void LogReleaseReaderLockToErrorLog(string lock_, object classInstance, string function)
        {
            string lockString;

            if (LogErrors == true)
            {
                lockString = NowString + ", Released ReaderLock ";
                try
                {
                    lockString = lockString + lock_;
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                lockString = lockString + ", Sender: ";
                try
                {
                    lockString = lockString + classInstance.ToString();
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                lockString = lockString + ", Function: ";
                try
                {
                    lockString = lockString + function;
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                if (LogThreadInfo == true)
                    lockString = lockString + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(lockString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Writer-lock request line in the same layout as the reader version; the two differ only
        /// in the words ReaderLock and WriterLock.
        /// </summary>
        public static void LogWriterLockRequestToErrorLog(string lock_, object classInstance, string function)
        {
            string lockString;

            if (LogErrors == true)
            {
                lockString = NowString + ", Requesting WriterLock ";
                try
                {
                    lockString = lockString + lock_;
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                lockString = lockString + ", Sender: ";
                try
                {
                    lockString = lockString + classInstance.ToString();
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                lockString = lockString + ", Function: ";
                try
                {
                    lockString = lockString + function;
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                if (LogThreadInfo == true)
                    lockString = lockString + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(lockString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Release line for a writer lock, paired with LogWriterLockRequestToErrorLog through the
        /// lock_ label.
        /// </summary>
        public static void LogReleaseWriterLockToErrorLog(string lock_, object classInstance, string function)
        {
            string lockString;

            if (LogErrors == true)
            {
                lockString = NowString + ", Released WriterLock ";
                try
                {
                    lockString = lockString + lock_;
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                lockString = lockString + ", Sender: ";
                try
                {
                    lockString = lockString + classInstance.ToString();
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                lockString = lockString + ", Function: ";
                try
                {
                    lockString = lockString + function;
                }
                catch
                {
                    lockString = lockString + "Nothing";
                }
                if (LogThreadInfo == true)
                    lockString = lockString + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(lockString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Writes free text as one timestamped entry. A message containing line breaks spreads over
        /// several log lines, and only the first carries the timestamp.
        /// </summary>
        public static void LogMessageToErrorLog(string message)
        {
            string nowString;

            if (LogErrors == true)
            {
                nowString = NowString + ", Message: ";
                try
                {
                    nowString = nowString + message;
                }
                catch
                {
                    nowString = nowString + "Nothing";
                }
                if (LogThreadInfo == true)
                    nowString = nowString + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(nowString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Records an event such as a thread starting or ending, in the layout of the function
        /// call line: time, "Event" and the name, Sender, Function, then ThreadString if
        /// LogThreadInfo is set.
        /// </summary>
        public static void LogEventToErrorLog(string eventName, object classInstance, string function)
        {
            LogLineToErrorLog(", Event: ", eventName, classInstance, function);
        }

        /// <summary>
        /// Event line without a function name; the Function field stays empty.
        /// </summary>
        public static void LogEventToErrorLog(string eventName, object classInstance)
        {
            LogEventToErrorLog(eventName, classInstance, null);
        }

        /// <summary>
        /// Logged once a wait for the named mutex is over: "Got Mutex" when it was obtained,
        /// "Did not get Mutex" when the wait failed.
        /// </summary>
        public static void LogGotMutexToErrorLog(string mutexName, bool got, object classInstance, string function)
        {
            LogLineToErrorLog((got ? ", Got " : ", Did not get ") + "Mutex ", mutexName, classInstance, function);
        }

        /// <summary>
        /// Logged once a reader lock request is over; got is false when the request timed out.
        /// It pairs with LogReaderLockRequestToErrorLog through the lock_ label.
        /// </summary>
        public static void LogGotReaderLockToErrorLog(string lock_, bool got, object classInstance, string function)
        {
            LogLineToErrorLog((got ? ", Got " : ", Did not get ") + "ReaderLock ", lock_, classInstance, function);
        }

        /// <summary>
        /// Writer-lock counterpart of LogGotReaderLockToErrorLog.
        /// </summary>
        public static void LogGotWriterLockToErrorLog(string lock_, bool got, object classInstance, string function)
        {
            LogLineToErrorLog((got ? ", Got " : ", Did not get ") + "WriterLock ", lock_, classInstance, function);
        }

        /// <summary>
        /// Shared body of the event and Got methods: time, what, name, Sender, Function, then
        /// ThreadString if LogThreadInfo is set.
        /// </summary>
        private static void LogLineToErrorLog(string what, string name, object classInstance, string function)
        {
            string line;

            if (LogErrors == true)
            {
                line = NowString + what;
                try
                {
                    line = line + name;
                }
                catch
                {
                    line = line + "Nothing";
                }
                line = line + ", Sender: ";
                try
                {
                    line = line + classInstance.ToString();
                }
                catch
                {
                    line = line + "Nothing";
                }
                line = line + ", Function: ";
                try
                {
                    line = line + function;
                }
                catch
                {
                    line = line + "Nothing";
                }
                if (LogThreadInfo == true)
                    line = line + ", " + ThreadString;
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(line);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Writes the current call stack as one multi-line block with no timestamp or thread text,
        /// so it can be tied to other entries only by the lines around it.
        /// </summary>
        public static void LogStackTraceToErrorLog()
        {
            string stackString;

            if (LogErrors == true)
            {
                // The true argument asks for file names and line numbers, which appear only when
                // debug symbols are available. The first frame is this method itself.
                StackTrace s = new StackTrace(true);
                stackString = s.ToString();
                if (ErrorLogStream != null && ErrorLogStreamMutex.WaitOne(100) == true)
                {
                    ErrorLogStream.WriteLine(stackString);
                    if (FlushLog == true)
                        ErrorLogStream.Flush();
                    ErrorLogStreamMutex.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Writes one timestamped line to a separate file under LogPath. It bypasses ErrorLogStream
        /// and does not check LogErrors or take the mutex. FileMode.Append creates the file when it
        /// is absent and starts writing at its end.
        /// </summary>
        public static void MessMessage(string fileName, string message)
        {
            FileStream fn = File.Open(LogPath + @"\" + fileName, FileMode.Append);
            StreamWriter sw = new StreamWriter(fn);

            sw.WriteLine(NowString + ", " + message);
            // Closing the writer also closes fn and flushes the line to disk.
            sw.Close();
        }

        /// <summary>
        /// Same line as MessMessage, but the file under LogPath is opened once, on the first call,
        /// and then kept open in swTeldelor2 with TeldelorLogOpen2 set to 1; later calls append to
        /// that file whatever fileName they pass. Each line is flushed as it is written.
        /// </summary>
        public static void MessMessage2(string fileName, string message)
        {
            if (TeldelorLogOpen2 == 0)
            {
                swTeldelor2 = new StreamWriter(File.Open(LogPath + @"\" + fileName, FileMode.Append));
                swTeldelor2.AutoFlush = true;
                TeldelorLogOpen2 = 1;
            }
            swTeldelor2.WriteLine(NowString + ", " + message);
        }

        /// <summary>
        /// Converts seconds since the Unix epoch to a UTC DateTime by way of the Windows file-time
        /// scale, which counts 100-nanosecond ticks from an earlier epoch.
        /// </summary>
        public static DateTime Time_T2DateTime(uint time_t)
        {
            // 11644473600 is the number of seconds between the file-time epoch and the Unix epoch,
            // and multiplying by 10000000 turns seconds into 100 ns ticks. Example: time_t 0 gives
            // 116444736000000000 ticks, the Unix epoch itself. The largest uint, 4294967295, gives
            // about 1.59e17 ticks, far below the limit of long, so the arithmetic cannot overflow.
            // Because time_t is unsigned, times before the Unix epoch cannot be passed in.
            DateTime res = DateTime.FromFileTimeUtc((((long)time_t + 11644473600L) * 10000000));
            return res;
        }

        public static uint ToUint(Color color)
        {
          // Packs the colour into one integer with red in the low byte, green in the next and blue
          // in the third; alpha is dropped, and the top byte is always zero. Example: pure red
          // (255,0,0) gives 255, and pure blue (0,0,255) gives 255*256*256 = 16711680.
          return (((uint)color.B * 256) + color.G) * 256 + color.R;
        }

        /// <summary>
        /// Removes the entry for key from tbl when present and hands its value back through value;
        /// a missing key leaves tbl and value unchanged. Hashtable throws ArgumentNullException for
        /// a null key.
        /// </summary>
        public static void ExtractSettingFromHashtable(Hashtable tbl, string key, ref object value)
        {
            if (tbl.Contains(key))
            {
                value = tbl[key];
                tbl.Remove(key);
            }
        }

        /// <summary>
        /// Takes a setting out of tbl by returning its value and removing the key, so repeated
        /// calls for one key return the value once and then null. A missing key and a key stored
        /// with a null value both return null and cannot be told apart. A null key makes Hashtable
        /// throw ArgumentNullException.
        /// </summary>
        public static object ExtractSettingFromHashtable(Hashtable tbl, string key)
        {
            object val = null;

            if (tbl.Contains(key))
            {
                val = tbl[key];
                tbl.Remove(key);
            }
            return val;
        }

        public static int TeldelorLogOpen2 = 0;
        public static StreamWriter swTeldelor2 = null;
    }
}
