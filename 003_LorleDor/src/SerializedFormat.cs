namespace LorleDor
{
    /// <summary>
    /// Defines the format of the serialized file.
    /// </summary>
    internal enum SerializedFormat
    {
        /// <summary>
        /// Binary format.
        /// </summary>
        Binary,
        /// <summary>
        /// Xml document format.
        /// </summary>
        Document
    }
}
