/*
 * Exposes two fixed strings through a property that returns a newly built array on every read.
 */
namespace DevExpress.UserSkins {
    public class LauncherSkins {

        public LauncherSkins() {

        }


        public string[] SkinInfo1 {

            get {
                return new string[] {
                    "Sage 2016",
                    "sage 2016."
                };

            }
        }

    }
}
