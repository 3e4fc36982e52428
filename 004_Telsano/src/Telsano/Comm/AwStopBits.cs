namespace Telsano.Comm
{
    /// <summary>
    /// Represents the standard stop bits for serial communications.
    /// </summary>
    public enum AwStopBits
    {
        /// <summary>
        /// One is zero here, so a default AwStopBits value means one stop bit.
        /// </summary>
        One,
        OnePointFive,
        Two
    }
}
