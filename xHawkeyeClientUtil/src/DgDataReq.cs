/*
 * Delegate type for void callbacks receiving one mdlStructures.MasterRequest, stReq.
 */
namespace xHawkeyeClientUtil
{
    public delegate void DgDataReq(xHawkEyeStructures.mdlStructures.MasterRequest stReq);
    
}
