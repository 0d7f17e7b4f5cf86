/*
 * Defines an exception type that carries only a caller-supplied message.
 */
using System;
using System.Data.SQLite;

namespace OpenNETCF.ORM
{
    public class SQLiteException : Exception
    {
        /// <summary>
        /// Hands the message unchanged to the base Exception.
        /// </summary>
        public SQLiteException(string message)
            : base(message)
        {
        }
    }
}
