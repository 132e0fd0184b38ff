/*
 * Submits a merchant application through the launcher window and waits for the API token it
 * publishes. Submit encrypts the model and sends it as a copy-data message. A worker task then
 * waits on a named native event, reads the token from a global atom referenced by the launcher
 * window's SpsApiToken property, and queries merchant status with whatever time remains. Meanwhile
 * the calling thread keeps pumping dispatcher messages.
 */
using System;
using System.Threading.Tasks;

using Sage.PaymentCenter.Lorvovia;
using Sage.PaymentCenter.Lorvovia.Native;

using Sage.PaymentCenter.Merchant;


namespace Sage.PaymentCenter.Lorvovia
{
    public static class MerchantApplication
    {
        public static string GetApiToken()
        {
            IntPtr handle = Common.GetSystemProp(Constants.SpsApiToken);
            if (handle != IntPtr.Zero)
            {
                // The property value is a global atom number, so its low 16 bits are cast back to
                // an atom and the atom's string is read.
                return NativeMethods.GlobalGetAtom((UInt16)handle.ToInt32());
            }

            return string.Empty;
        }


        public static MerchantStatusResponse Submit(MerchantApplicationModel model, int timeout)
        {
            string formData = new ModelEncryptor(Constants.PublicKey).Encode(model);

            var response = new MerchantStatusResponse();

            // send the submission to the server
            IntPtr handle = Common.GetSystemProp(Constants.LauncherProperty);
            // A false return means no live launcher window was found, so an empty response comes
            // back.
            if (!Common.SendLauncherData(handle, Constants.MerchantSubmission, formData))
                return response;

            // Zero means send only, without waiting for a token.
            if (timeout == 0)
                return response;

            if (timeout < 0)
            {
                // default to 120 seconds
                timeout = 120000;
            }

            var result = Task.Run(() =>
            {
                // wait until we get the api token returned from the server
                using (NativeEvent apiToken = Common.CreateEvent(Constants.SpsApiTokenEvent))
                {
                    int tickCount = Environment.TickCount;

                    bool signaled = apiToken.WaitOne(timeout);

                    int elapsed = Environment.TickCount - tickCount;

                    if (!signaled) // timeout
                        return response;

                    // The token is read from the launcher window found before sending, not by a
                    // fresh search.
                    IntPtr globalAtom = NativeMethods.GetProp(handle, Constants.SpsApiToken);

                    if (globalAtom == IntPtr.Zero)
                        return response;

                    string token = NativeMethods.GlobalGetAtom((ushort)globalAtom.ToInt32());

                    if (string.IsNullOrEmpty(token))
                        return response;

                    // The status call gets only the time left: with timeout 120000 and a 30000 ms
                    // wait it gets 90000.
                    if (elapsed >= timeout)
                        return response;

                    timeout -= elapsed;

                    return MerchantAccount.GetStatus(token, timeout);
                }
            });

            result.WaitWithPumping();

            if (!result.IsFaulted)
                return result.Result;

            // Rethrows the innermost exception rather than the task's AggregateException.
            throw Common.GetRootException(result.Exception);
        }


        /// <summary>
        /// Gets the merchant status for an api token.
        /// </summary>
        public static MerchantStatusResponse CheckStatus(string apiToken, int timeout)
        {
            if (string.IsNullOrEmpty(apiToken))
                throw new ArgumentNullException("apiToken");

            return MerchantAccount.GetStatus(apiToken, timeout);
        }


        /// <summary>
        /// Creates a new merchant application model.
        /// </summary>
        public static MerchantApplicationModel CreateModel()
        {
            return new MerchantApplicationModel(Constants.ClientId);
        }
    }
}
