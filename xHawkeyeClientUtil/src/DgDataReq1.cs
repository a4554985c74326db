/*
 * Delegate type for void callbacks receiving two strings, sClientCode and ExchName.
 */
namespace xHawkeyeClientUtil
{
    public delegate void DgDataReq1(string sClientCode,string ExchName);
}
