/*
 * Delegate type for void callbacks that receive a single string, Msg.
 */
namespace xHawkeyeClientUtil
{
    public delegate void DgShowActivity(string Msg);
}
