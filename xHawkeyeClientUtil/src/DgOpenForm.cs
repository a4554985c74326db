/*
 * Delegate type for void callbacks receiving a ClientDataNEW and a MessageCodes value.
 */
using static xHawkEyeStructures.mdlStructures;

namespace xHawkeyeClientUtil
{
    public delegate void DgOpenForm(ClientDataNEW ReqStru, MessageCodes MsgCode);
}
