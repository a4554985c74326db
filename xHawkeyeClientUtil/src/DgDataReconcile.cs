/*
 * Delegate type for callbacks receiving a DataTable together with a MessageCodes value.
 */
using static xHawkEyeStructures.mdlStructures;
using System.Data;

namespace xHawkeyeClientUtil
{
    public delegate void DgDataReconcile(DataTable dt, MessageCodes MsgCode);
}
