/*
 * Holds the running edition name in one static, settable, application-wide field.
 */
namespace CommChk
{
    using Telsano.Comm;  //For Light Edition

    public class AppValue
    {
        public AppValue()
        {
        }

        public static string EditionName = "Light Edition";

    }
}
