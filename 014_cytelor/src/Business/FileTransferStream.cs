using System;
using System.IO;

namespace cytelor.Business
{
	/// <summary>
	/// A file coming from the portal, read once from start to end; Position counts the bytes read so far.
	/// </summary>
	public class FileTransferStream : Stream
	{
		private readonly Stream source;
		private long position;

		public FileTransferStream(Stream source)
		{
			this.source = source;
		}

		public override bool CanRead { get { return true; } }
		public override bool CanSeek { get { return false; } }
		public override bool CanWrite { get { return false; } }
		public override long Length { get { return source.Length; } }

		public override long Position
		{
			get { return position; }
			set { throw new NotSupportedException(); }
		}

		public override int Read(byte[] buffer, int offset, int count)
		{
			int read = source.Read(buffer, offset, count);
			position += read;
			return read;
		}

		public override void Flush() { }
		public override long Seek(long offset, SeekOrigin origin) { throw new NotSupportedException(); }
		public override void SetLength(long value) { throw new NotSupportedException(); }
		public override void Write(byte[] buffer, int offset, int count) { throw new NotSupportedException(); }

		protected override void Dispose(bool disposing)
		{
			if(disposing) source.Dispose();
			base.Dispose(disposing);
		}
	}
}
