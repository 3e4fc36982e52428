/*
 * Lists three code types, numbered implicitly from zero in their declared order.
 */
using System.Text;

namespace Telsano.ExEncoding
{
    public enum AwCodeType
    {
        Ascii,
        Iso,
        Eia
    }
}
