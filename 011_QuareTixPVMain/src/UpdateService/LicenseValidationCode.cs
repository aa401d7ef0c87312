using System.CodeDom.Compiler;
using System.Runtime.Serialization;

namespace QuareTix.PV.Main.UpdateService
{
	[DataContract(Name="LicenseValidationCode", Namespace="http://schemas.datacontract.org/2004/07/LicenseManagement.Server")]
	[GeneratedCode("System.Runtime.Serialization", "4.0.0.0")]
	public enum LicenseValidationCode
	{
		[EnumMember]
		Undefined,
		[EnumMember]
		Success,
		[EnumMember]
		LicenseIsLocked = 10,
		[EnumMember]
		ContractIsNotValid = 12,
		[EnumMember]
		LicenseNotFound = 13,
		[EnumMember]
		LicenseHardwareChanged = 14,
		[EnumMember]
		ContractIsValidButEnds = 15
	}
}
