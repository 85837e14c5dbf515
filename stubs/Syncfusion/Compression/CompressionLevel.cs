// Stand-in for Syncfusion Compression (not served by any registry): the levels its callers name, each with the zlib number it stands for.
namespace Syncfusion.Compression
{
    public enum CompressionLevel
    {
        NoCompression = 0,
        BestSpeed = 1,
        Normal = 5,
        /// <summary>Smallest output, zlib level 9.</summary>
        Best = 9,
        BestCompression = Best
    }
}
