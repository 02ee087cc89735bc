using System;
using System.Runtime.Serialization;

namespace com.belrabex.editor.services
{
	/// <summary>
	/// Exception class that represents all the errors launched by the services.
	/// </summary>
	[SerializableAttribute()]
	public class ServicesException : ApplicationException
	{
		public ServicesException() : base() {}
		public ServicesException(string message) : base(message) {}
		public ServicesException(string message, Exception inner) : base(message, inner) {}
		protected ServicesException(SerializationInfo info, StreamingContext context) {}
	}
}
