/*
 * Delegate type for void callbacks that receive one ClientMasterRequest value.
 */
using static xHawkEyeStructures.mdlStructures;

namespace xHawkeyeClientUtil
{
    public delegate void DgDataClientReq(ClientMasterRequest stReq);
}
