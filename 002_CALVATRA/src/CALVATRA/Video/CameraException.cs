using System; 

namespace CALVATRA.Video
{
	/// <summary>
	/// This exception is the base class for all exceptions raised by the camera classes.
	/// </summary>
	public class CameraException : ApplicationException
	{
		#region Public Fields

		/// <summary>
		/// Type of the sender of this event.
		/// </summary>
		public Type senderClass;
		/// <summary>
		/// The object of the sender of this event.
		/// </summary>
		public System.Object sender;

		#endregion
		#region CameraException Methods

		/// <summary>
		/// Create a new CameraException instance.
		/// </summary>
		/// <param name="message">A message describing the error.</param>
		/// <param name="inner">The exception that caused this exception to propagate.</param>
		public CameraException(System.String message, System.Exception inner):base(message, inner)
		{
		}

		/// <summary>
		/// Create a new CameraException instance.
		/// </summary>
		/// <param name="message">A message describing the error.</param>
		public CameraException(System.String message):base(message)
		{
		}

		/// <summary>
		/// Create a new CameraException instance.
		/// </summary>
		public CameraException():base()
		{
		}

		#endregion
	}
}
