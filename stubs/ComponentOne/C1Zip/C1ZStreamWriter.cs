// Stand-in for ComponentOne C1Zip: a zlib-format compressing stream over DotNetZip's ZlibCodec; Close closes the base stream.
using System.IO;
using Ionic.Zlib;

namespace C1.C1Zip
{
    public class C1ZStreamWriter : Stream
    {
        private readonly Stream baseStream;
        private readonly ZlibCodec codec = new ZlibCodec();
        private readonly byte[] work = new byte[16384];
        private bool closed;

        public C1ZStreamWriter(Stream baseStream, CompressionLevelEnum level)
        {
            this.baseStream = baseStream;
            codec.InitializeDeflate(Levels.ToZlib(level), true);
        }

        public override void Write(byte[] buffer, int offset, int count)
        {
            codec.InputBuffer = buffer;
            codec.NextIn = offset;
            codec.AvailableBytesIn = count;
            Deflate(FlushType.None);
        }

        /// <summary>Pushes what is compressed so far to the base stream (a zlib sync flush), so it can be read back.</summary>
        public override void Flush()
        {
            Deflate(FlushType.Sync);
            baseStream.Flush();
        }

        private void Deflate(FlushType flush)
        {
            int rc;
            do
            {
                codec.OutputBuffer = work;
                codec.NextOut = 0;
                codec.AvailableBytesOut = work.Length;
                rc = codec.Deflate(flush);
                if (rc != ZlibConstants.Z_OK && rc != ZlibConstants.Z_STREAM_END && rc != ZlibConstants.Z_BUF_ERROR)
                    throw new ZlibException("Deflating: " + codec.Message);
                baseStream.Write(work, 0, work.Length - codec.AvailableBytesOut);
            } while (codec.AvailableBytesIn > 0 || codec.AvailableBytesOut == 0 || (flush == FlushType.Finish && rc != ZlibConstants.Z_STREAM_END));
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && !closed)
            {
                closed = true;
                codec.AvailableBytesIn = 0;
                Deflate(FlushType.Finish);
                codec.EndDeflate();
                baseStream.Close();
            }
            base.Dispose(disposing);
        }

        public override bool CanRead => false;
        public override bool CanSeek => false;
        public override bool CanWrite => true;
        public override long Length => throw new System.NotSupportedException();
        public override long Position { get => throw new System.NotSupportedException(); set => throw new System.NotSupportedException(); }
        public override int Read(byte[] buffer, int offset, int count) => throw new System.NotSupportedException();
        public override long Seek(long offset, SeekOrigin origin) => throw new System.NotSupportedException();
        public override void SetLength(long value) => throw new System.NotSupportedException();
    }
}
