/*
 * Delegate type for callbacks taking an AdvClientMasterRequest plus four DataTables: dtSPAN,
 * dtExposure, dtMTM and dtPositionLimit.
 */
using static xHawkEyeStructures.mdlStructures;
using System.Data;

namespace xHawkeyeClientUtil
{
    public delegate void DgDataADVClientSave(AdvClientMasterRequest oAdvClientMasterRequest, DataTable dtSPAN, DataTable dtExposure, DataTable dtMTM, DataTable dtPositionLimit);

}
