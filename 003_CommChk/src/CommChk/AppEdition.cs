/*
 * Defines the product edition names as string constants for code that compares or shows edition
 * text.
 */
using System.Windows.Forms;

namespace CommChk
{
    public struct AppEdition
    {
        public const string LightEdition = "Light Edition";
        public const string StandardEdition = "Standard Edition";
        public const string ProfessionalEdition = "Professional Edition";
    }
}
