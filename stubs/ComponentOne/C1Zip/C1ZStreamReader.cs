// Stand-in for ComponentOne C1Zip: a zlib-format decompressing stream over DotNetZip's ZlibStream; Close closes the base stream.
using System.IO;
using Ionic.Zlib;

namespace C1.C1Zip
{
    public class C1ZStreamReader : Stream
    {
        private readonly ZlibStream z;

        public C1ZStreamReader(Stream baseStream)
        {
            z = new ZlibStream(baseStream, CompressionMode.Decompress, false);
        }

        public override int Read(byte[] buffer, int offset, int count) => z.Read(buffer, offset, count);

        protected override void Dispose(bool disposing)
        {
            if (disposing) z.Dispose();
            base.Dispose(disposing);
        }

        public override bool CanRead => true;
        public override bool CanSeek => false;
        public override bool CanWrite => false;
        public override void Flush() { }
        public override long Length => throw new System.NotSupportedException();
        public override long Position { get => throw new System.NotSupportedException(); set => throw new System.NotSupportedException(); }
        public override long Seek(long offset, SeekOrigin origin) => throw new System.NotSupportedException();
        public override void SetLength(long value) => throw new System.NotSupportedException();
        public override void Write(byte[] buffer, int offset, int count) => throw new System.NotSupportedException();
    }
}
