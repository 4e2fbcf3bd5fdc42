/*
 * Declares seven serializable exception types, each derived from ApplicationException. None adds
 * members or logic; each has only the four usual constructors, every one of which forwards to the
 * matching base constructor. Callers therefore tell these conditions apart by catching the
 * exception type alone, and any detail must travel in the message or the inner exception.
 */
using System;
using System.Runtime.Serialization;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Application specific exceptions.
	/// </summary>
    [Serializable()]
    public class TrialException : System.ApplicationException
	{
        public TrialException() { }
        /// <summary>
        /// Passes the message straight to the base class without localizing it; any localization is
        /// the caller's job.
        /// </summary>
        public TrialException(string message) : base(message) { }
        /// <summary>
        /// Keeps the original exception as InnerException, so the first failure stays available
        /// when one exception is wrapped in another.
        /// </summary>
        public TrialException(string message, System.Exception inner) : base(message, inner) { }
        /// <summary>
        /// Together with [Serializable], this constructor lets an instance be rebuilt when it is
        /// deserialized, for example when it crosses a remoting or application-domain boundary.
        /// </summary>
        public TrialException(SerializationInfo info,StreamingContext context) : base(info,context) { }
	}

    [Serializable()]
    public class FetchException : System.ApplicationException
	{
        public FetchException() { }
        public FetchException(string message) : base(message) { }
        public FetchException(string message, System.Exception inner) : base(message, inner) { }
        public FetchException(SerializationInfo info, StreamingContext context) : base(info, context) { }

	}
   
    /// <summary>
    /// Shares the same plain structure as the others, so it carries no data beyond the message and
    /// inner exception.
    /// </summary>
    [Serializable()]
    public class AyConcurrencyException : System.ApplicationException
    {
        public AyConcurrencyException() { }
        public AyConcurrencyException(string message) : base(message) { }
        public AyConcurrencyException(string message, System.Exception inner) : base(message, inner) { }
        public AyConcurrencyException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable()]
    public class AyAyaFileTooLargeException : System.ApplicationException
    {
        public AyAyaFileTooLargeException() { }
        public AyAyaFileTooLargeException(string message) : base(message) { }
        public AyAyaFileTooLargeException(string message, System.Exception inner) : base(message, inner) { }
        public AyAyaFileTooLargeException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable()]
    public class LiteDBTypeInvalidException : System.ApplicationException
    {
        public LiteDBTypeInvalidException() { }
        public LiteDBTypeInvalidException(string message) : base(message) { }
        public LiteDBTypeInvalidException(string message, System.Exception inner) : base(message, inner) { }
        public LiteDBTypeInvalidException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable()]
    public class AyNotSubscribedForThisVersionException : System.ApplicationException
    {
        public AyNotSubscribedForThisVersionException() { }
        public AyNotSubscribedForThisVersionException(string message) : base(message) { }
        public AyNotSubscribedForThisVersionException(string message, System.Exception inner) : base(message, inner) { }
        public AyNotSubscribedForThisVersionException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable()]
	public class AySchemaOutDatedException : System.ApplicationException
	{
		public AySchemaOutDatedException(){}
		public AySchemaOutDatedException(string message):base(message){}
		public AySchemaOutDatedException(string message, System.Exception inner):base(message,inner){}
		public AySchemaOutDatedException(SerializationInfo info,StreamingContext context):base(info,context){}
	}

	



}
