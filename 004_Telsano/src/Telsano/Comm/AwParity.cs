using System.IO.Ports;

namespace Telsano.Comm
{
    /// <summary>
    /// Represents the standard parity bits for serial communications.
    /// </summary>
    public enum AwParity
    {
        /// <summary>
        /// Implicit numbering from zero means that reordering members changes any stored numeric
        /// value.
        /// </summary>
        None,
        Odd,
        Even,
        Mark,
        Space
    };
}
