/*
 * Same signature as DgDataReq: a void callback taking one MasterRequest.
 */
namespace xHawkeyeClientUtil
{
    public delegate void DgDataSave(xHawkEyeStructures.mdlStructures.MasterRequest stReq);
}
