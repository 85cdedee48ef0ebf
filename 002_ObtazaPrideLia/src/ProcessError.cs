/*
 * Holds the errors and warnings gathered while processing input line by line. Each entry carries a
 * line number and a message, and errors may also carry the exception that caused them. The string
 * constants hold the names of the public properties they describe.
 */
using System;
using System.Collections.Generic;

namespace Obtaza.PrideLia
{
    public class ProcessErrors : List<ProcessError>
    {
    }

    public class ProcessError
    {
        /// <summary>
        /// These strings equal the property names below, so any renamed property must get a
        /// matching constant.
        /// </summary>
        public const string FIELD_LineNumber = "LineNumber";
        public const string FIELD_Message = "Message";
        public const string FIELD_ErrorMessage = "ErrorMessage";


        private Exception _exception;
        private string _message;
        private string _lineNumber;

        public Exception Exception
        {
            get { return _exception; }
        }

        public string Message
        {
            get { return _message; }
        }

        public string LineNumber
        {
            get { return _lineNumber; }
        }

        /// <summary>
        /// Returns an empty string rather than null when no exception was recorded, so callers can
        /// show it without checking for null.
        /// </summary>
        public string ErrorMessage
        {
            get
            {
                if (_exception == null)
                    return string.Empty;

                return _exception.Message;
            }
        }

        /// <summary>
        /// The integer line number is stored as text, so both constructors produce the same string
        /// form; the string overload allows labels that are not numbers.
        /// </summary>
        public ProcessError(int lineNumber, string message, Exception ex)
        {
            _lineNumber = lineNumber.ToString();
            _message = message;
            _exception = ex;
        }

        public ProcessError(string lineNumber, string message, Exception ex)
        {
            _lineNumber = lineNumber;
            _message = message;
            _exception = ex;
        }
    }

    public class ProcessWarnings : List<ProcessWarning>
    {
    }

    public class ProcessWarning
    {
        public const string FIELD_LineNumber = "LineNumber";
        public const string FIELD_Message = "Message";

        private string _message;
        /// <summary>
        /// Unlike ProcessError, warnings keep the line number as an int.
        /// </summary>
        private int _lineNumber;

        public string Message
        {
            get { return _message; }
        }

        public int LineNumber
        {
            get { return _lineNumber; }
        }

        public ProcessWarning(int lineNumber, string message)
        {
            _lineNumber = lineNumber;
            _message = message;
        }
    }
}
