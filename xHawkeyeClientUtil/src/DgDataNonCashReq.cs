/*
 * Delegate type for callbacks that take no arguments and return nothing.
 */
namespace xHawkeyeClientUtil
{
    public delegate void DgDataNonCashReq();
}
