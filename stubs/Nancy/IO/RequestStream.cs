// Stand-in for Nancy 1.x (not served here): the request body, read forward only.
using System;
using System.IO;

namespace Nancy.IO
{
    public class RequestStream : Stream
    {
        private readonly Stream inner;

        public RequestStream(Stream inner)
        {
            this.inner = inner ?? Stream.Null;
        }

        public override bool CanRead => true;
        public override bool CanSeek => false;
        public override bool CanWrite => false;
        public override long Length => throw new NotSupportedException();
        public override long Position { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }

        public override int Read(byte[] buffer, int offset, int count) => inner.Read(buffer, offset, count);

        public override void Flush() { }

        public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();

        public override void SetLength(long value) => throw new NotSupportedException();

        public override void Write(byte[] buffer, int offset, int count) => throw new NotSupportedException();
    }
}
