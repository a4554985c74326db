/*
 * Same signature as DgOpenForm: a void callback taking ClientDataNEW and MessageCodes.
 */
using static xHawkEyeStructures.mdlStructures;

namespace xHawkeyeClientUtil
{
    public delegate void DgReportReq(ClientDataNEW ReqStru, MessageCodes MsgCode);
}
