/*
 * Thin pass-throughs from service management calls to ServiceUtil, returning its int status codes
 * unchanged. IsServiceInstalled also fills servicePath through the ref parameter with whatever
 * GetServicePath writes.
 */
using AltaVik.SetupInterop.Managed;

namespace AltaVik.SetupFramework.Services
{
	public class SrvUtil
	{
		public static int DeleteInstalledService(string strServiceName)
		{
			return ServiceUtil.DeleteService(strServiceName);
		}

		public static int InstallService(string strServiceName,string strExecutablePath)
		{
			return ServiceUtil.InstallService(strServiceName,strExecutablePath);
		}

		public static int StopService(string strServiceName)
		{
			return ServiceUtil.StopService(strServiceName);
		}

		public static int StartService(string strServiceName)
		{
			return ServiceUtil.QStartService(strServiceName);
		}

		public static int IsServiceInstalled(string serviceName,ref string servicePath)
		{
			return ServiceUtil.GetServicePath(serviceName,ref servicePath);
		}
	}
}
