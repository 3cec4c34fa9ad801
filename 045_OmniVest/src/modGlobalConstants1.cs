/*
 * Product name and version strings, held as static fields; some are built by joining others.
 */
using System.Windows.Forms;
using System.ServiceModel;
using DrasaDex;

public static class modGlobalConstants1
{
	public static string COMPANY_NAME = "Dalriza Systems, Inc.";
	public static string COMPANY_NAME_SHORT = "Dalriza";
	public static string PRODUCT_NAME = "OVAPI";
	public static string PRODUCT_NAME_FULL = "OmniVestAPI";

	public static string COPYWRITE_DATE = "2010";

	public static string COPYWRITE = "Copyright(c) " + COPYWRITE_DATE + " " + COMPANY_NAME;
	public static string PRODUCT_MAJOR = "1";
	public static string PRODUCT_VERSION_MAIN = PRODUCT_MAJOR;
	public static string PRODUCT_VERSION_RELEASE = "1";
	public static string PRODUCT_VERSION_BUILD = "1";
	public static string PRODUCT_VERSION_FULL = PRODUCT_VERSION_MAIN + "." + PRODUCT_VERSION_RELEASE + "." + PRODUCT_VERSION_BUILD + ".0";
}
