namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// this is for image exchanges
    /// </summary>
    public class ImageUtil
    {
        /// <summary>
        /// Obtain Image Name based on Expiry Status
        /// </summary>
        /// <param name="intExpiryStatus">Wrapped Expiry Status Value</param>
        /// <returns>Status Image Name</returns>

        public static string GetNameImage(int intExpiryStatus)
        {
          
            // Codes 1 to 4 pick grid images and 101 to 104 pick alert images; every other code,
            // including 0, gives the gray image from the default branch.
            string strImageName = "16X16_gray.png";
            switch (intExpiryStatus)
            {
                //this is the align, sad etc image list for grid use
                case 1:
                    strImageName = "images/16X16_green.png";
                    break;
                case 2:
                    strImageName = "images/16X16_yellow.png";
                    break;
                case 3:
                    strImageName = "images/16X16_red.png";
                    break;
                case 4:
                    strImageName = "images/16X16_orange.png";
                    break;
                    
                //this is image list for MPI images
                case 101:
                    strImageName = "images/20xX_green_alert.png";
                    break;
                case 102:
                    strImageName = "images/20xX_yellow_alert.png";
                    break;
                case 103:
                    strImageName = "images/20xX_red_alert.png";
                    break;
                case 104:
                    strImageName = "images/20xX_orange_alert.png";
                    break;
                default:
                    strImageName = "images/16X16_gray.png";
                    break;
            }
            return strImageName;
        }
    }
}
