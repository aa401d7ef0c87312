using System;
using System.Security;
using System.Security.Permissions;
using System.Runtime.Serialization;
using ZaltaVex.Licensing.v5;

namespace ZaltaVex.Licensing.Nlm.v5
{
	/// <summary>
	/// The exception that is thrown when a network license check fails.
	/// </summary>
	[Serializable()]
	public class NetworkLicenseException : SecureLicenseException
	{
		#region Constructors
		/// <summary>
		/// Initializes a new NetworkLicenseException instance.
		/// </summary>
		public NetworkLicenseException()
			: base()
		{

		}
		/// <summary>
		/// Initializes a new NetworkLicenseException instance with the specified error string.
		/// </summary>
		/// <param name="errorId">The ID of the error message to use.</param>
		/// <param name="innerException">The exception that is the immediate cause of this exception, or null if no inner exception is specified.</param>
		/// <param name="severity">The severity of this exception.</param>
		/// <param name="args">The arguments to add to this exception.</param>
		public NetworkLicenseException(string errorId, Exception innerException, ErrorSeverity severity, params object[] args)
			: base(errorId, innerException, severity, args)
		{
		}
		/// <summary>
		/// Initializes a new NetworkLicenseException instance with the specified error string.
		/// </summary>
		/// <param name="errorId">The ID of the error message to use.</param>
		/// <param name="innerException">The exception that is the immediate cause of this exception, or null if no inner exception is specified.</param>
		/// <param name="args">The arguments to add to this exception.</param>
		public NetworkLicenseException(string errorId, Exception innerException, params object[] args)
			: this(errorId, innerException, ErrorSeverity.Error, args)
		{
		}
		/// <summary>
		/// Initializes a new NetworkLicenseException instance with the specified error string.
		/// </summary>
		/// <param name="errorId">The ID of the error message to use.</param>
		/// <param name="innerException">The exception that is the immediate cause of this exception, or null if no inner exception is specified.</param>
		public NetworkLicenseException(string errorId, Exception innerException)
			: this(errorId, innerException, ErrorSeverity.Error, new object[] { })
		{
		}
		/// <summary>
		/// Initializes a new NetworkLicenseException instance with the specified error string.
		/// </summary>
		/// <param name="errorId">The ID of the error message to use.</param>
		/// <param name="args">The arguments to add to this exception.</param>
		public NetworkLicenseException(string errorId, params object[] args)
			: this(errorId, null, ErrorSeverity.Error, args)
		{
		}
		/// <summary>
		/// Initializes a new NetworkLicenseException instance with the specified error string.
		/// </summary>
		/// <param name="errorId">The ID of the error message to use.</param>
		public NetworkLicenseException(string errorId)
			: this(errorId, null, ErrorSeverity.Error, new object[] { })
		{
		}

		/// <summary>
		/// Initializes a new NetworkLicenseException instance.
		/// </summary>
		/// <param name="info">The SerializationInfo that holds the serialized object data about the exception being thrown.</param>
		/// <param name="context">The StreamingContext that contains contextual information about the source or destination.</param>
		protected NetworkLicenseException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
		#endregion

		#region Methods
		/// <summary>
		/// Sets the SerializationInfo with information about the exception.
		/// </summary>
		/// <param name="info">The SerializationInfo that holds the serialized object data about the exception being thrown.</param>
		/// <param name="context">The StreamingContext that contains contextual information about the source or destination.</param>
		[SecurityCritical]
		[SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter = true)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// No fields are added at this level, so the base class serializes all state.
			base.GetObjectData(info, context);
		}
		#endregion
	}
}
