/*
 * Delegate type for void callbacks that receive one DataTable, dt.
 */
using System.Data;

namespace xHawkeyeClientUtil
{
    public delegate void DgDataNonCashUpdate(DataTable dt);
}
