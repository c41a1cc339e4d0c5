/*
 * Event arguments that carry log text, which callers can only read through Log.
 */
namespace Independentsoft.Email
{
    public class WriteLogEventArgs : System.EventArgs
    {
        /// <summary>
        /// Set only inside this assembly; the constructor leaves it null, so Log returns null until
        /// it is assigned.
        /// </summary>
        internal string LogText;

        public WriteLogEventArgs()
        {
        }

        public string Log
        {
            get
            {
                return LogText;
            }
        }
    }
}
