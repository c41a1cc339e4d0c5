using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.CompilerServices;
using Independentsoft.Email;
using Independentsoft.Email.Imap;
using Independentsoft.Email.Mime;
using Independentsoft.Email.Pop3;


namespace Independentsoft
{
    namespace Email
    {
        public class Logger
        {
            #region Member Variables

            private StreamWriter streamWriter = null;
            private Stream stream = null;
            private string path = null;
            private bool append = false;
            private WriteLogEventHandler _writeLog;
            #endregion

            #region Constructors and Destructors

            public Logger()
            {
            }

            public Logger(string path)
                : this(path, false)
            {
            }

            public Logger(string path, bool append)
                : this()
            {
                this.path = path;
                this.append = append;
            }

            public Logger(Stream stream)
                : this()
            {
                this.stream = stream;
            }

            #endregion

            #region Events

            //Occurs when write log is called.
            public event WriteLogEventHandler WriteLog
            {
                [MethodImpl(MethodImplOptions.Synchronized)]
                add
                {
                    _writeLog = (WriteLogEventHandler)System.Delegate.Combine(_writeLog, value);
                }
                [MethodImpl(MethodImplOptions.Synchronized)]
                remove
                {
                    _writeLog = (WriteLogEventHandler)System.Delegate.Remove(_writeLog, value);
                }
            }


            #endregion

            #region Methods

            readonly private WriteLogEventArgs writeLogEventArgs = new WriteLogEventArgs();

            /// <summary>
            /// Writes a string value to the log.
            /// </summary>
            /// <param name="value">A string representing a log entry.</param>
            public void Write(string value)
            {
                WriteLogEventHandler handler = _writeLog;
                if (handler != null)
                {
                    WriteLogEventArgs eventArgs = this.writeLogEventArgs;
                    eventArgs.LogText = value;
                    handler(this, eventArgs);
                }

                if (streamWriter != null && stream.CanWrite)
                {
                    streamWriter.Write(value);
                    streamWriter.Flush();
                }
            }

            /// <summary>
            /// Writes a line of characters to the string writer. The line terminator string is written
            /// to the string writer after the character data.
            /// </summary>
            /// <param name="line">A log entry message to write.</param>
            public void WriteLine(string line)
            {
                WriteLogEventHandler handler = _writeLog;
                if (handler != null)
                {
                    WriteLogEventArgs eventArgs = this.writeLogEventArgs;
                    eventArgs.LogText = line;
                    handler(this, eventArgs);
                }

                if (streamWriter != null && stream.CanWrite)
                {
                    streamWriter.WriteLine(line);
                    streamWriter.Flush();
                }
            }

            /// <summary>
            /// Open log.
            /// </summary>
            public void Open()
            {
                if (path != null)
                {
                    if (append)
                    {
                        stream = new FileStream(path, FileMode.Append);
                    }
                    else
                    {
                        stream = new FileStream(path, FileMode.Create);
                    }
                }

                if (stream != null)
                {
                    streamWriter = new StreamWriter(stream);
                }
            }
                
            /// <summary>
            /// Gets or sets the log file stream.
            /// </summary>
            public Stream Stream
            {
                get
                {
                    return stream;
                }
                set
                {
                    stream = value;
                }
            }

            /// <summary>
            /// Gets or sets the log file path.
            /// </summary>
            public string Path
            {
                get
                {
                    return path;
                }
                set
                {
                    path = value;
                }
            }

            /// <summary>
            /// Gets or sets a value indicating whether the log file should be opened for appending.
            /// </summary>
            public bool Append
            {
                get
                {
                    return append;
                }
                set
                {
                    append = value;
                }
            }

            /// <summary>
            /// Close log.
            /// </summary>
            public void Close()
            {
                if (path != null)
                {
                    if (stream != null)
                    {
                        stream.Close();
                    }
                }
            }
            #endregion
        }
    }
}
