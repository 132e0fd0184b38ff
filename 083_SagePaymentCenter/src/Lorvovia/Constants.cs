using System;


namespace Sage.PaymentCenter.Lorvovia
{
    internal class Constants
    {
        /// <summary>
        /// Base64-decodes the input and XORs each byte with a running key that starts at the byte
        /// count mod 256 and grows by each source byte, filling chars from the end; e.g. bytes
        /// 10,20,30 use keys 3,13,33 and give chars 63,25,9.
        /// </summary>
        private static String ObfuscateDecode(string value)
        {
            if (String.IsNullOrEmpty(value))
                throw new ArgumentNullException("value");

            Byte[] bytes = Convert.FromBase64String(value);
            Char[] chars = new Char[bytes.Length];

            int index1 = bytes.Length - 1;
            int index2 = bytes.Length;

            foreach (Byte source in bytes)
            {
                chars[index1--] = (Char)(source ^ (index2 % 256));
                index2 += source;
            }

            return new String(chars);
        }


        public static string PublicKey
        {
            get { return ObfuscateDecode("oSUQGe8r0RzeMvbJS5N8yuYLF///9sFqkwADFBhPtBrrF///9sF5gE3+5RvtGcJ+8//87OrbPuvzxCUq9cYeAk2CdtHBFynhIucd2V+HGDnvzRQ76+TZH0mDMzDBEAIRyWLl9NwdwXr18P6JeeHKNvNNgiYm/bs1wjQN9QW4CBl1jSjtNfXRKaJN5VqlESHCBAYk4TyMWdZR1c4fAR2leda3CikY4QQd0W2ZDz/FEt8xoV2gfPPKXeTDN+T38zbAHNNpjBcOM8MEFrFv7uJPoBM8hgwuBjPa6znn6E+uNJsHIzPJKdAOARqlct3bEwlPgj3oKORMkTfjMNgf0znTO4d/9O6iTL1z/tq6IDyRdcQ0w1+dETLr5TCXX8pS3Lp/jW3x4+/xJfD05kDi/sIPFyXt0ScL4ingQ9nqS6893vjTL+ACDS7kxyAUzxsWxQd/td4z0g4SyDWyVPAf1C/uxH6+sljw9w7APOAEPtZJrBzkAj//3MAeBTbMQ8AuwTDSJeIFIKZY3x31vE3+5RvtGcJtgFvs6Q8r0RzeMvbJWA=="); }
        }

        public static string ClientId
        {
            get { return ObfuscateDecode("VTX2zlyCBgwNJcgSVYp0jWuEYtshwBcs0ibe"); }
        }

        public static string ClientSecret
        {
            get { return ObfuscateDecode("YscPHj79gAMPd4ZxmAlk+4xsmQd19pV9iRZf5eyrcYYJcPWc"); }
        }

        public const string RedirectUrl = "https://www.paymentportal.example/webservices/oauth/authorize/00000000-0000-0000-0000-000000000000";

        /// <summary>
        /// The Windows WM_COPYDATA message number, used by SendLauncherData.
        /// </summary>
        public const uint WmCopydata = 0x4A;

        /// <summary>
        /// Request codes placed in dwData of the copy-data message so the launcher can tell a
        /// merchant submission from a dashboard request.
        /// </summary>
        public const int MerchantSubmission = 200;
        public const int PaymentDashboard = 201;

        public const string GlobalFormat = (@"Global\{0}");

        public const string SpsApiTokenEvent = "SpsApiTokenEvent";

        public const string SpsApiToken = "SpsApiToken";

        public const string LauncherProperty = "LauncherHandle";
    }
}
