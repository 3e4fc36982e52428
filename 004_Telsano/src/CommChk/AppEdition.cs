/*
 * Defines three edition name strings as constants, readable without creating an instance of the
 * struct.
 */
using Telsano.Comm;

namespace CommChk
{
    public struct AppEdition
    {
        public const string LightEdition = "Light Edition";
        public const string StandardEdition = "Standard Edition";
        public const string ProfessionalEdition = "Professional Edition";
    }
}
