using System;

namespace Telsano.ExEncoding
{
	/// <summary>
	/// Class to convert code.
	/// </summary>
	public class AwCodeConvert
	{
		/// <summary>
		/// Character code table (ASCII->ISO).
		/// </summary>
		private byte[] _asciiToISO = new byte[256];

		/// <summary>
		/// Character code table (ASCII->EIA).
		/// </summary>
		private byte[] _asciiToEIA = new byte[256];
		
		/// <summary>
		/// Character code table (ISO->ASCII).
		/// </summary>
		private byte[] _isoToASCII = new byte[256];

		/// <summary>
		/// Character code table (ISO->EIA).
		/// </summary>
		private byte[] _isoToEIA = new byte[256];

		/// <summary>
		/// Character code table (EIA->ASCII).
		/// </summary>
		private byte[] _eiaToASCII = new byte[256];

		/// <summary>
		/// Character code table (EIA->ISO).
		/// </summary>
		private byte[] _eiaToISO = new byte[256];


		/// <summary>
		/// Builds all six tables once, so a converter can be used as soon as it is constructed.
		/// </summary>
		public AwCodeConvert()
		{
			setupCodeData();
		}


		/// <summary>
		/// Convert a character code into in ASCII.
		/// </summary>
		/// <param name="srcValue">A source character code.</param>
		/// <param name="srcCodeType">A source character code type.</param>
		/// <returns>A converted character code in ASCII.</returns>
		public byte ConvertToAscii(byte srcValue, AwCodeType srcCodeType)
		{
			// Converts one byte. Any byte is a valid index into the 256-entry tables, so no range
			// check is needed. A result of 0x00 means there is no equivalent, or the input was
			// NUL.
			byte dstValue;

			switch(srcCodeType)
			{
				case AwCodeType.Ascii:
					// A same-type conversion returns the input unchanged, even for codes the
					// tables would map to 0x00.
					dstValue = srcValue;					// same value
					break;
				case AwCodeType.Eia:
					dstValue = _eiaToASCII[srcValue];
					break;
				case AwCodeType.Iso:
					dstValue = _isoToASCII[srcValue];
					break;
				// An AwCodeType value outside the enum gives 0x00 rather than an exception.
				default:
					dstValue = 0x00;
					break;
			}

			return dstValue;
		}

		/// <summary>
		/// Convert a character code into in ISO6937.
		/// </summary>
		/// <param name="srcValue">A source character code.</param>
		/// <param name="srcCodeType">A source character code type.</param>
		/// <returns>A converted character code in ISO6937.</returns>
		public byte ConvertToIso(byte srcValue, AwCodeType srcCodeType)
		{
			// Same rules as ConvertToAscii: 0x00 marks a character with no ISO code.
			byte dstValue;

			switch(srcCodeType)
			{
				case AwCodeType.Ascii:
					dstValue = _asciiToISO[srcValue];
					break;
				case AwCodeType.Eia:
					dstValue = _eiaToISO[srcValue];
					break;
				case AwCodeType.Iso:
					dstValue = srcValue;				// same value
					break;
				default:
					dstValue = 0x00;
					break;
			}
			return dstValue;
		}

		/// <summary>
		/// Convert a character code into in EIA-J CPC A-7008.
		/// </summary>
		/// <param name="srcValue">A source character code.</param>
		/// <param name="srcCodeType">A source character code type.</param>
		/// <returns>A converted character code  in EIA-J CPC A-7008.</returns>
		public byte ConvertToEia(byte srcValue, AwCodeType srcCodeType)
		{
			// Same rules as ConvertToAscii: 0x00 marks a character with no EIA code.
			byte dstValue;

			switch(srcCodeType)
			{
				case AwCodeType.Ascii:
					dstValue = _asciiToEIA[srcValue];
					break;
				case AwCodeType.Eia:
					dstValue = srcValue;				// same value
					break;
				case AwCodeType.Iso:
					dstValue = _isoToEIA[srcValue];
					break;
				default:
					dstValue = 0x00;
					break;
			}

			return dstValue;	
		}


		/// <summary>
		/// Make character code table.
		/// </summary>
		private void setupCodeData()
		{
			#region convert ASCII data 

			#region ASCII->ISO

			// Only indexes 0x00-0x7F are filled. Indexes 0x80-0xFF keep the zero from array
			// creation, so ASCII input above 0x7F converts to 0x00. Zero is the no-code marker in
			// every table, which also makes NUL look the same as an unmappable character.
			_asciiToISO[0] = 0x00;		// 0x00 NUL
			_asciiToISO[1] = 0x81;		// 0x01 SOH
			_asciiToISO[2] = 0x82;		// 0x02 STX
			_asciiToISO[3] = 0x03;		// 0x03 ETX
			_asciiToISO[4] = 0x84;		// 0x04 EOT
			_asciiToISO[5] = 0x05;		// 0x05 ENQ
			_asciiToISO[6] = 0x06;		// 0x06 ACK
			_asciiToISO[7] = 0x87;		// 0x07 BEL
			_asciiToISO[8] = 0x88;		// 0x08 BS
			_asciiToISO[9] = 0x09;		// 0x09 HT
			_asciiToISO[10] = 0x0A;		// 0x0A LF
			_asciiToISO[11] = 0x8B;		// 0x0B VT
			_asciiToISO[12] = 0x0C;		// 0x0C FF
			_asciiToISO[13] = 0x8D;		// 0x0D CR
			_asciiToISO[14] = 0x8E;		// 0x0E SO
			_asciiToISO[15] = 0x0F;		// 0x0F SI
			_asciiToISO[16] = 0x90;		// 0x10 DLE
			_asciiToISO[17] = 0x11;		// 0x11 DC1
			_asciiToISO[18] = 0x12;		// 0x12 DC2
			_asciiToISO[19] = 0x93;		// 0x13 DC3
			_asciiToISO[20] = 0x14;		// 0x14 DC4
			_asciiToISO[21] = 0x95;		// 0x15 NAK
			_asciiToISO[22] = 0x96;		// 0x16 SYN
			_asciiToISO[23] = 0x17;		// 0x17 ETB
			_asciiToISO[24] = 0x18;		// 0x18 CAN
			_asciiToISO[25] = 0x99;		// 0x19 EM
			_asciiToISO[26] = 0x9A;		// 0x1A SUB
			_asciiToISO[27] = 0x1B;		// 0x1B ESC
			_asciiToISO[28] = 0x9C;		// 0x1C IS4
			_asciiToISO[29] = 0x1D;		// 0x1D IS3
			_asciiToISO[30] = 0x1E;		// 0x1E IS2
			_asciiToISO[31] = 0x9F;		// 0x1F IS1
			_asciiToISO[32] = 0xA0;		// 0x20 Spase
			_asciiToISO[33] = 0x21;		// 0x21 !
			_asciiToISO[34] = 0x22;		// 0x22 "
			_asciiToISO[35] = 0xA3;		// 0x23 #
			_asciiToISO[36] = 0x24;		// 0x24 $
			_asciiToISO[37] = 0xA5;		// 0x25 %
			_asciiToISO[38] = 0xA6;		// 0x26 &
			_asciiToISO[39] = 0x27;		// 0x27 '
			_asciiToISO[40] = 0x28;		// 0x28 (
			_asciiToISO[41] = 0xA9;		// 0x29 )
			_asciiToISO[42] = 0xAA;		// 0x2A *
			_asciiToISO[43] = 0x2B;		// 0x2B +
			_asciiToISO[44] = 0xAC;		// 0x2C ,
			_asciiToISO[45] = 0x2D;		// 0x2D -
			_asciiToISO[46] = 0x2E;		// 0x2E .
			_asciiToISO[47] = 0xAF;		// 0x2F /
			_asciiToISO[48] = 0x30;		// 0x30 0
			_asciiToISO[49] = 0xB1;		// 0x31 1
			_asciiToISO[50] = 0xB2;		// 0x32 2
			_asciiToISO[51] = 0x33;		// 0x33 3
			_asciiToISO[52] = 0xB4;		// 0x34 4
			_asciiToISO[53] = 0x35;		// 0x35 5
			_asciiToISO[54] = 0x36;		// 0x36 6
			_asciiToISO[55] = 0xB7;		// 0x37 7
			_asciiToISO[56] = 0xB8;		// 0x38 8
			_asciiToISO[57] = 0x39;		// 0x39 9
			_asciiToISO[58] = 0x3A;		// 0x3A :
			_asciiToISO[59] = 0xBB;		// 0x3B ;
			_asciiToISO[60] = 0x3C;		// 0x3C <
			_asciiToISO[61] = 0xBD;		// 0x3D =
			_asciiToISO[62] = 0xBE;		// 0x3E >
			_asciiToISO[63] = 0x3F;		// 0x3F ?
			_asciiToISO[64] = 0xC0;		// 0x40 @
			_asciiToISO[65] = 0x41;		// 0x41 A
			_asciiToISO[66] = 0x42;		// 0x42 B
			_asciiToISO[67] = 0xC3;		// 0x43 C
			_asciiToISO[68] = 0x44;		// 0x44 D
			_asciiToISO[69] = 0xC5;		// 0x45 E
			_asciiToISO[70] = 0xC6;		// 0x46 F
			_asciiToISO[71] = 0x47;		// 0x47 G
			_asciiToISO[72] = 0x48;		// 0x48 H
			_asciiToISO[73] = 0xC9;		// 0x49 I
			_asciiToISO[74] = 0xCA;		// 0x4A J
			_asciiToISO[75] = 0x4B;		// 0x4B K
			_asciiToISO[76] = 0xCC;		// 0x4C L
			_asciiToISO[77] = 0x4D;		// 0x4D M
			_asciiToISO[78] = 0x4E;		// 0x4E N
			_asciiToISO[79] = 0xCF;		// 0x4F O
			_asciiToISO[80] = 0x50;		// 0x50 P
			_asciiToISO[81] = 0xD1;		// 0x51 Q
			_asciiToISO[82] = 0xD2;		// 0x52 R
			_asciiToISO[83] = 0x53;		// 0x53 S
			_asciiToISO[84] = 0xD4;		// 0x54 T
			_asciiToISO[85] = 0x55;		// 0x55 U
			_asciiToISO[86] = 0x56;		// 0x56 V
			_asciiToISO[87] = 0xD7;		// 0x57 W
			_asciiToISO[88] = 0xD8;		// 0x58 X
			_asciiToISO[89] = 0x59;		// 0x59 Y
			_asciiToISO[90] = 0x5A;		// 0x5A Z
			_asciiToISO[91] = 0xDB;		// 0x5B [
			_asciiToISO[92] = 0x5C;		// 0x5C bsla
			_asciiToISO[93] = 0xDD;		// 0x5D ]
			_asciiToISO[94] = 0xDE;		// 0x5E ^
			_asciiToISO[95] = 0x5F;		// 0x5F _
			_asciiToISO[96] = 0x60;		// 0x60 `
			_asciiToISO[97] = 0xE1;		// 0x61 a
			_asciiToISO[98] = 0xE2;		// 0x62 b
			_asciiToISO[99] = 0x63;		// 0x63 c
			_asciiToISO[100] = 0xE4;	// 0x64 d
			_asciiToISO[101] = 0x65;	// 0x65 e
			_asciiToISO[102] = 0x66;	// 0x66 f
			_asciiToISO[103] = 0xE7;	// 0x67 g
			_asciiToISO[104] = 0xE8;	// 0x68 h
			_asciiToISO[105] = 0x69;	// 0x69 i
			_asciiToISO[106] = 0x6A;	// 0x6A j
			_asciiToISO[107] = 0xEB;	// 0x6B k
			_asciiToISO[108] = 0x6C;	// 0x6C l
			_asciiToISO[109] = 0xED;	// 0x6D m
			_asciiToISO[110] = 0xEE;	// 0x6E n
			_asciiToISO[111] = 0x6F;	// 0x6F o
			_asciiToISO[112] = 0xF0;	// 0x70 p
			_asciiToISO[113] = 0x71;	// 0x71 q
			_asciiToISO[114] = 0x72;	// 0x72 r
			_asciiToISO[115] = 0xF3;	// 0x73 s
			_asciiToISO[116] = 0x74;	// 0x74 t
			_asciiToISO[117] = 0xF5;	// 0x75 u
			_asciiToISO[118] = 0xF6;	// 0x76 v
			_asciiToISO[119] = 0x77;	// 0x77 w
			_asciiToISO[120] = 0x78;	// 0x78 x
			_asciiToISO[121] = 0xF9;	// 0x79 y
			_asciiToISO[122] = 0xFA;	// 0x7A z
			_asciiToISO[123] = 0x7B;	// 0x7B {
			_asciiToISO[124] = 0xFC;	// 0x7C |
			_asciiToISO[125] = 0x7D;	// 0x7D }
			_asciiToISO[126] = 0x7E;	// 0x7E 
			_asciiToISO[127] = 0xFF;	// 0x7F DEL

			#endregion

			#region ASCII->EIA
			// Every character without an EIA code maps to 0x00. Lower-case letters reuse the
			// upper-case codes, so case is lost in this direction: 'A' 0x41 and 'a' 0x61 both give
			// 0x61.
			_asciiToEIA[0] = 0x00;		// 0x00 NUL
			_asciiToEIA[1] = 0x00;		// 0x01 SOH
			_asciiToEIA[2] = 0x00;		// 0x02 STX
			_asciiToEIA[3] = 0x00;		// 0x03 ETX
			_asciiToEIA[4] = 0x00;		// 0x04 EOT
			_asciiToEIA[5] = 0x00;		// 0x05 ENQ
			_asciiToEIA[6] = 0x00;		// 0x06 ACK
			_asciiToEIA[7] = 0x00;		// 0x07 BEL
			_asciiToEIA[8] = 0x2A;		// 0x08 BS
			_asciiToEIA[9] = 0x3E;		// 0x09 HT
			_asciiToEIA[10] = 0x80;		// 0x0A LF
			_asciiToEIA[11] = 0x00;		// 0x0B VT
			_asciiToEIA[12] = 0x00;		// 0x0C FF
			_asciiToEIA[13] = 0x00;		// 0x0D CR
			_asciiToEIA[14] = 0x00;		// 0x0E SO
			_asciiToEIA[15] = 0x00;		// 0x0F SI
			_asciiToEIA[16] = 0x00;		// 0x10 DLE
			_asciiToEIA[17] = 0x00;		// 0x11 DC1
			_asciiToEIA[18] = 0x00;		// 0x12 DC2
			_asciiToEIA[19] = 0x00;		// 0x13 DC3
			_asciiToEIA[20] = 0x00;		// 0x14 DC4
			_asciiToEIA[21] = 0x00;		// 0x15 NAK
			_asciiToEIA[22] = 0x00;		// 0x16 SYN
			_asciiToEIA[23] = 0x00;		// 0x17 ETB
			_asciiToEIA[24] = 0x00;		// 0x18 CAN
			_asciiToEIA[25] = 0x00;		// 0x19 EM
			_asciiToEIA[26] = 0x00;		// 0x1A SUB
			_asciiToEIA[27] = 0x00;		// 0x1B ESC
			_asciiToEIA[28] = 0x00;		// 0x1C IS4
			_asciiToEIA[29] = 0x00;		// 0x1D IS3
			_asciiToEIA[30] = 0x00;		// 0x1E IS2
			_asciiToEIA[31] = 0x00;		// 0x1F IS1
			_asciiToEIA[32] = 0x10;		// 0x20 Spase
			_asciiToEIA[33] = 0x00;		// 0x21 !
			_asciiToEIA[34] = 0x00;		// 0x22 "
			_asciiToEIA[35] = 0x00;		// 0x23 #
			_asciiToEIA[36] = 0x00;		// 0x24 $
			_asciiToEIA[37] = 0x0B;		// 0x25 %
			_asciiToEIA[38] = 0x0E;		// 0x26 &
			_asciiToEIA[39] = 0x00;		// 0x27 '
			_asciiToEIA[40] = 0x1A;		// 0x28 (
			_asciiToEIA[41] = 0x4A;		// 0x29 )
			_asciiToEIA[42] = 0x00;		// 0x2A *
			_asciiToEIA[43] = 0x70;		// 0x2B +
			_asciiToEIA[44] = 0x3B;		// 0x2C ,
			_asciiToEIA[45] = 0x40;		// 0x2D -
			_asciiToEIA[46] = 0x6B;		// 0x2E .
			_asciiToEIA[47] = 0x31;		// 0x2F /
			_asciiToEIA[48] = 0x20;		// 0x30 0
			_asciiToEIA[49] = 0x01;		// 0x31 1
			_asciiToEIA[50] = 0x02;		// 0x32 2
			_asciiToEIA[51] = 0x13;		// 0x33 3
			_asciiToEIA[52] = 0x04;		// 0x34 4
			_asciiToEIA[53] = 0x15;		// 0x35 5
			_asciiToEIA[54] = 0x16;		// 0x36 6
			_asciiToEIA[55] = 0x07;		// 0x37 7
			_asciiToEIA[56] = 0x08;		// 0x38 8
			_asciiToEIA[57] = 0x19;		// 0x39 9
			_asciiToEIA[58] = 0x00;		// 0x3A :
			_asciiToEIA[59] = 0x00;		// 0x3B ;
			_asciiToEIA[60] = 0x00;		// 0x3C <
			_asciiToEIA[61] = 0x00;		// 0x3D =
			_asciiToEIA[62] = 0x00;		// 0x3E >
			_asciiToEIA[63] = 0x00;		// 0x3F ?
			_asciiToEIA[64] = 0x00;		// 0x40 @
			_asciiToEIA[65] = 0x61;		// 0x41 A
			_asciiToEIA[66] = 0x62;		// 0x42 B
			_asciiToEIA[67] = 0x73;		// 0x43 C
			_asciiToEIA[68] = 0x64;		// 0x44 D
			_asciiToEIA[69] = 0x75;		// 0x45 E
			_asciiToEIA[70] = 0x76;		// 0x46 F
			_asciiToEIA[71] = 0x67;		// 0x47 G
			_asciiToEIA[72] = 0x68;		// 0x48 H
			_asciiToEIA[73] = 0x79;		// 0x49 I
			_asciiToEIA[74] = 0x51;		// 0x4A J
			_asciiToEIA[75] = 0x52;		// 0x4B K
			_asciiToEIA[76] = 0x43;		// 0x4C L
			_asciiToEIA[77] = 0x54;		// 0x4D M
			_asciiToEIA[78] = 0x45;		// 0x4E N
			_asciiToEIA[79] = 0x46;		// 0x4F O
			_asciiToEIA[80] = 0x57;		// 0x50 P
			_asciiToEIA[81] = 0x58;		// 0x51 Q
			_asciiToEIA[82] = 0x49;		// 0x52 R
			_asciiToEIA[83] = 0x32;		// 0x53 S
			_asciiToEIA[84] = 0x23;		// 0x54 T
			_asciiToEIA[85] = 0x34;		// 0x55 U
			_asciiToEIA[86] = 0x25;		// 0x56 V
			_asciiToEIA[87] = 0x26;		// 0x57 W
			_asciiToEIA[88] = 0x37;		// 0x58 X
			_asciiToEIA[89] = 0x38;		// 0x59 Y
			_asciiToEIA[90] = 0x29;		// 0x5A Z
			_asciiToEIA[91] = 0x00;		// 0x5B [
			_asciiToEIA[92] = 0x00;		// 0x5C bsla
			_asciiToEIA[93] = 0x00;		// 0x5D ]
			_asciiToEIA[94] = 0x00;		// 0x5E ^
			_asciiToEIA[95] = 0x00;		// 0x5F _
			_asciiToEIA[96] = 0x00;		// 0x60 `
			_asciiToEIA[97] = 0x61;		// 0x61 a
			_asciiToEIA[98] = 0x62;		// 0x62 b
			_asciiToEIA[99] = 0x73;		// 0x63 c
			_asciiToEIA[100] = 0x64;	// 0x64 d
			_asciiToEIA[101] = 0x75;	// 0x65 e
			_asciiToEIA[102] = 0x76;	// 0x66 f
			_asciiToEIA[103] = 0x67;	// 0x67 g
			_asciiToEIA[104] = 0x68;	// 0x68 h
			_asciiToEIA[105] = 0x79;	// 0x69 i
			_asciiToEIA[106] = 0x51;	// 0x6A j
			_asciiToEIA[107] = 0x52;	// 0x6B k
			_asciiToEIA[108] = 0x43;	// 0x6C l
			_asciiToEIA[109] = 0x54;	// 0x6D m
			_asciiToEIA[110] = 0x45;	// 0x6E n
			_asciiToEIA[111] = 0x46;	// 0x6F o
			_asciiToEIA[112] = 0x57;	// 0x70 p
			_asciiToEIA[113] = 0x58;	// 0x71 q
			_asciiToEIA[114] = 0x49;	// 0x72 r
			_asciiToEIA[115] = 0x32;	// 0x73 s
			_asciiToEIA[116] = 0x23;	// 0x74 t
			_asciiToEIA[117] = 0x34;	// 0x75 u
			_asciiToEIA[118] = 0x25;	// 0x76 v
			_asciiToEIA[119] = 0x26;	// 0x77 w
			_asciiToEIA[120] = 0x37;	// 0x78 x
			_asciiToEIA[121] = 0x38;	// 0x79 y
			_asciiToEIA[122] = 0x29;	// 0x7A z
			_asciiToEIA[123] = 0x00;	// 0x7B {
			_asciiToEIA[124] = 0x00;	// 0x7C |
			_asciiToEIA[125] = 0x00;	// 0x7D }
			_asciiToEIA[126] = 0x00;	// 0x7E 
			_asciiToEIA[127] = 0x7F;	// 0x7F DEL
			#endregion

			#endregion

			#region set ISO data
			// Initialize
			for (int i = 0; i <= 255; i++)
			{
				// The reverse tables are built from the forward ASCII tables, so these blocks must
				// stay after them. Zero-filling first makes any ISO code that no ASCII code
				// reaches convert to 0x00.
				_isoToASCII[i] = 0x00;
			}

			//
			// make data
			//
			for (int i = 0; i <= 255; i++)
			{
				byte srcValue = _asciiToISO[i];

				// Zero results are skipped so that an unmappable ASCII code never claims slot 0.
				// There is no duplicate check: if two ASCII codes ever shared an ISO code, the
				// higher index would win.
				if (0x00 != srcValue)
				{
					_isoToASCII[srcValue] = (byte) i;
				}
			}
			#endregion

			#region set EIA data
			// Initialize
			for (int i = 0; i <= 255; i++)
			{
				// The first-wins test below depends on every slot starting at 0x00.
				_eiaToASCII[i] = 0x00;
			}

			//
			// make data
			//
			for (int i = 0; i <= 255; i++)
			{
				byte srcValue = _asciiToEIA[i];

				// Several ASCII codes share one EIA code, so only the first, lowest index is kept.
				// EIA 0x61 converts back to 0x41 'A', never to 0x61 'a'.
				if ( 0x00 != srcValue && 0x00 == _eiaToASCII[srcValue] )
				{
					_eiaToASCII[srcValue] = (byte) i;
				}
			}
			#endregion

			#region set ISO<->EIA data
			// Initialize
			for (int i = 0; i <= 255; i++)
			{
				// Both directions start at 0x00, the no-mapping value, and the first-wins test on
				// _eiaToISO relies on this.
				_isoToEIA[i] = 0x00;
				_eiaToISO[i] = 0x00;
			}

			//
			// make data
			//
			for (int i = 0; i <= 255; i++)
			{
				// ISO and EIA codes are paired through their shared ASCII index. A character
				// missing from either table gets no entry. For example, '!' has no EIA code, so
				// ISO 0x21 converts to EIA 0x00.
				byte isoValue = _asciiToISO[i];
				byte eiaValue = _asciiToEIA[i];

				if (0x00 != eiaValue && 0x00 != isoValue)
				{
					// This assignment is unguarded, so a later ASCII index with the same ISO code
					// would overwrite an earlier one.
					_isoToEIA[isoValue] = eiaValue;
					// First-wins, as in EIA->ASCII: EIA 0x61 gives ISO 0x41, the ISO code of 'A'
					// at index 65, not 0xE1, the ISO code of 'a'.
					if (0x00 == _eiaToISO[eiaValue]) 
					{
						_eiaToISO[eiaValue] = isoValue;
					}
				}
			}
			#endregion
		}
	}

	/// <summary>
	/// Character code type.
	/// </summary>
	public enum AwCodeType
	{
		Ascii = 0,
		Iso,
		Eia,
	}
}
