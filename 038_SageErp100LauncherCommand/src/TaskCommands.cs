/*
 * Named integer task identifiers for the company, date, user, password, run and exit actions; the
 * values are not consecutive, and Max, 300, is the largest.
 */
namespace Sage.Erp100.Launcher.Command
{
    public static class TaskCommands
    {
        public const int Topics = 1;
        public const int About = 4;
        public const int Company = 200;
        public const int Date = 201;
        public const int User = 202;
        public const int Password = 206;
        public const int Run = 211;
        public const int Exit = 212;
        public const int Eis = 214;
        public const int Company2 = 219;
        public const int Max = 300;
    }
}
