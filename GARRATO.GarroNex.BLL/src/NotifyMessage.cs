/*
 * Holds a notification's subject and body, both fixed by the constructor and readable only through
 * getters; the helper's message dispatcher returns one per request, with an empty subject and an
 * error body for root object types it does not handle.
 */
using System;

using CSLA;

namespace GARRATO.GarroNex.BLL
{
    public class NotifyMessage
    {
        #region Private Fields
        private string _subject;
        private string _message;
        #endregion

        #region Constructor

        /// <summary>
        /// Create new object
        /// </summary>
        /// <param name="Subject">The subject string</param>
        /// <param name="Message">The message</param>
        public NotifyMessage(String Subject, String Message)
        {
            _subject = Subject;
            _message = Message;
        }
        #endregion

        #region Public Methods
        public string Subject
        {
            get { return _subject; }
        }
        public string Message
        {
            get { return _message; }
        }
        #endregion
    }
}
