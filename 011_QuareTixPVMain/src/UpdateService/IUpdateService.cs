using System;
using System.CodeDom.Compiler;
using System.ServiceModel;

namespace QuareTix.PV.Main.UpdateService
{
	[GeneratedCode("System.ServiceModel", "4.0.0.0")]
	[ServiceContract(ConfigurationName="UpdateService.IUpdateService")]
	public interface IUpdateService
	{
		[OperationContract(Action="http://tempuri.org/IUpdateService/CheckUpdatesAvaibility", ReplyAction="http://tempuri.org/IUpdateService/CheckUpdatesAvaibilityResponse")]
		UpdateStatus CheckUpdatesAvaibility(string serialNumber, string hash, string programmVersion, string programName, string databaseVersion, int databaseUnixDate, string language);

		[OperationContract(Action="http://tempuri.org/IUpdateService/IsSerialNumberInDb", ReplyAction="http://tempuri.org/IUpdateService/IsSerialNumberInDbResponse")]
		bool IsSerialNumberInDb(string serialNumber);

		[OperationContract(Action="http://tempuri.org/IUpdateService/GetVersion", ReplyAction="http://tempuri.org/IUpdateService/GetVersionResponse")]
		string GetVersion();
	}
}
