/*
 * Delegate type whose callbacks receive a ClientMasterRequest, an AdvClientMasterRequest and five
 * DataTables, the last being dtCMTMLink.
 */
using static xHawkEyeStructures.mdlStructures;
using System.Data;

namespace xHawkeyeClientUtil
{
    public delegate void DgDataClientSave(ClientMasterRequest stReq, AdvClientMasterRequest oAdvClientMasterRequest, DataTable dtSPAN, DataTable dtExposure, DataTable dtMTM, DataTable dtPositionLimit, DataTable dtCMTMLink);
    
}
