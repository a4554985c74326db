/*
 * Same signature as DgOpenForm: ClientDataNEW plus MessageCodes, returning nothing.
 */
using static xHawkEyeStructures.mdlStructures;

namespace xHawkeyeClientUtil
{
    public delegate void DgOpenForm1(ClientDataNEW ReqStru, MessageCodes MsgCode);
}
