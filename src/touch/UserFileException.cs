/*
 * Exception type with the three standard constructors, passing message and inner exception to the
 * base.
 */
using System;

namespace touch
{
    public class UserFileException : Exception
    {
        public UserFileException() : base() { }
        public UserFileException(string message) : base(message) { }
        public UserFileException(string message, Exception inner) : base(message, inner) { }
    }
}
