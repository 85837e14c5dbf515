// Stand-in for ComponentOne C1Zip: the compression levels its callers use (values as their comments give them).
namespace C1.C1Zip
{
    public enum CompressionLevelEnum
    {
        DefaultCompression = -1,
        NoCompression = 0,
        BestSpeed = 1,
        BestCompression = 9
    }

    internal static class Levels
    {
        internal static Ionic.Zlib.CompressionLevel ToZlib(CompressionLevelEnum level) =>
            (int)level >= 0 && (int)level <= 9 ? (Ionic.Zlib.CompressionLevel)(int)level : Ionic.Zlib.CompressionLevel.Default;
    }
}
