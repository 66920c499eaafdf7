/*
 * Wraps BinaryReader so lone bytes and byte arrays are read as 16-bit values cut to their low
 * byte, while ReadString raises a flag so any byte reads made inside the base string reader
 * consume plain bytes.
 */
using System.IO;

namespace SysaVo.ChartFX
{
	// Reads bytes stored as 16-bit values, except while reading strings.
	internal sealed class CompatBinaryReader : BinaryReader
	{
		public CompatBinaryReader(Stream stream)
			: base(stream)
		{

		}

		bool skipNextString = false;

		public override string ReadString() 
		{ 
			string retStr;

			// Set before the base call so its nested ReadByte or ReadBytes calls pass straight
			// through.
			skipNextString = true;
			retStr = base.ReadString();
			skipNextString = false;
			return retStr;
		}

		public override byte ReadByte()
		{
			if (this.skipNextString)
				return base.ReadByte();
			else
				return (byte)base.ReadInt16();
		}

		public override byte[] ReadBytes(int count)
		{
			if (this.skipNextString)
				return base.ReadBytes(count);
			else
			{
				// A negative count throws OverflowException here.
				byte[] bytes = new byte[checked((uint)count)];
				for (int i = 0; i < count; i++)
				{
					// Each element consumes two stream bytes, keeping the low one: bytes 0x34 0x12
					// give 0x1234, stored as 0x34.
					bytes[i]=(byte)base.ReadInt16();
				}
				return bytes;
			}
		}
	}
}
