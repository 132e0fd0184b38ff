/*
 * Asks the launcher window to open the payment dashboard by finding its handle through the
 * LauncherHandle window property and sending it a copy-data message tagged PaymentDashboard with
 * no payload.
 */
using System;

using Sage.PaymentCenter.OAuth.Interfaces;

using Sage.PaymentCenter.Lorvovia;
using Sage.PaymentCenter.Lorvovia.Native;

namespace Sage.PaymentCenter.Lorvovia
{
    public static class Dashboard
    {
        public static IAuthorizeResult DisplayDashboard(string gatewayId)
        {
            return DisplayDashboard(gatewayId, string.Empty, string.Empty);
        }

        public static IAuthorizeResult DisplayDashboard(string gatewayId, string refreshToken, string refreshTokenKey)
        {
            IntPtr handle = Common.GetSystemProp(Constants.LauncherProperty);
            Common.SendLauncherData(handle, Constants.PaymentDashboard, null);
            return null;
        }
    }
}
