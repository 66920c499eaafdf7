/*
 * Signs byte data with an RSA key and a SHA-1 hash, and checks such signatures. Each constructor
 * gets a provider through GetProvider: either with its own key, or with a key loaded from XML in a
 * file or string. SaveKeys writes that key out as XML. SignToBase64 and SignStream produce Base64
 * text, and VerifySignature decodes Base64 input and reports failures through a ChartFeatures
 * code. The static settings are shared by every instance and are read at construction time, and
 * GetProvider may rewrite KeyContainerName when it retries.
 */
using System;
using System.Globalization ;
using System.IO ;
using System.Security.Cryptography;
using Microsoft.Win32;

namespace SysaVo.ChartFX.Base
{
	sealed internal class RsaLicenseSigner : IDisposable
	{
		// const
		const string psVStamp = "__##cfx__" ;

		/// <summary>
		/// Registry subkey under LocalMachine where SaveKeyName stores the container name; while it
		/// is null, GetProvider makes no retry under a new name.
		/// </summary>
		static internal string RegistryPath = null ;
		static internal string KeyContainerName = "SysaVo_ChartFX" ;
		static internal bool UseMachineStore = false ;

		// private members
		RSACryptoServiceProvider _rsaCSP ;

		/// <summary>
		/// Tries the default provider and the named machine-store container in an order chosen by
		/// UseMachineStore, falling back to the other on an exception; returns null only when both
		/// attempts throw.
		/// </summary>
		static private RSACryptoServiceProvider CreateProvider( )
		{
			CspParameters csp = new CspParameters() ;
			csp.KeyContainerName = KeyContainerName ;
			csp.Flags = CspProviderFlags.UseMachineKeyStore  ;
			RSACryptoServiceProvider rsa = null ;
			if( UseMachineStore )
			{
				try
				{
					rsa = new RSACryptoServiceProvider( csp ) ;
				}
				catch
				{
					try
					{
						rsa = new RSACryptoServiceProvider() ;
					}
					catch
					{
						return null ;
					}
				}
			}
			else
			{
				try
				{
					rsa = new RSACryptoServiceProvider() ;
				}
				catch
				{
					try
					{
						rsa = new RSACryptoServiceProvider( csp ) ;
					}
					catch
					{
						return null ;
					}
				}
			}

			try
			{
				// With PersistKeyInCsp false, the key is not kept in the container once the
				// provider is released; a failure to set it is ignored and the provider is still
				// returned.
				rsa.PersistKeyInCsp = false ;
			}
			catch
			{
			}
			return rsa ;
		}


		/// <summary>
		/// Opens the subkey writable and stores the current container name; every exception is
		/// swallowed, and a missing subkey makes SetValue throw inside the try.
		/// </summary>
		static private void SaveKeyName( )
		{
			Microsoft.Win32.RegistryKey reg = null ;
			try
			{
				reg = Registry.LocalMachine.OpenSubKey( RegistryPath, true ) ;
				reg.SetValue( "CryptoKeyName", KeyContainerName ) ;
			}
			catch
			{
			}
			if( reg != null )
				reg.Close() ;
		}

		static private string ReadFile( string f )
		{
			StreamReader re = File.OpenText( f ) ;
			string s = re.ReadToEnd() ;
			re.Close() ;
			return s ;
		}

		/// <summary>
		/// If the first creation fails, renames the container and retries. A name like "__##cfx__4"
		/// becomes "__##cfx__5". A name without the prefix, or with a non-numeric suffix, becomes
		/// "__##cfx__0". int.MaxValue wraps to 1. Only when the counter is 0 is one more try made
		/// with a random suffix.
		/// </summary>
		static private RSACryptoServiceProvider GetProvider( )
		{
			RSACryptoServiceProvider rsa = CreateProvider() ;
			if( rsa != null )
				return rsa ;
			if( RegistryPath == null )
				return null ;

			int n = 0 ;
			if( KeyContainerName.StartsWith( psVStamp ) )
			{
				try
				{
					n = int.Parse( KeyContainerName.Substring( psVStamp.Length ) ) ;
					if( n == int.MaxValue )
						n = 1 ;
					else
						n ++ ;
				}
				catch
				{
				}
			}
			KeyContainerName = string.Format( "{0}{1}", psVStamp, n ) ;
			rsa = CreateProvider() ;
			if( rsa != null )
			{
				SaveKeyName() ;
				return rsa ;
			}
			else
			if( n == 0 )
			{
				Random r = new Random() ;
				KeyContainerName = string.Format( "{0}{1}", psVStamp, r.Next() ) ;
				rsa = CreateProvider() ;
				if( rsa != null )
				{
					SaveKeyName() ;
					return rsa ;
				}
				else
					return null ;
			}
			else
				return null ;
		}

		/// <summary>
		/// Any exception, including one from a null provider, makes this return null rather than
		/// throw.
		/// </summary>
		static private RSACryptoServiceProvider FromXml( string xml )
		{
			RSACryptoServiceProvider rsa = GetProvider() ;
			try
			{
				rsa.FromXmlString( xml ) ;
				return rsa ;
			}
			catch
			{
				return null ;
			}
		}

		static private RSACryptoServiceProvider FromFile( string f )
		{
			string xml = ReadFile( f ) ;
			return FromXml( xml ) ;
		}

		/// <summary>
		/// The first path gets the public-only XML and the second the full XML with private
		/// parameters; CreateText overwrites existing files.
		/// </summary>
		static private void WriteKeys( RSACryptoServiceProvider rsa, string xmlPublic, string xmlFull )
		{
			StreamWriter swPrv = File.CreateText( xmlPublic ) ;
			swPrv.Write( rsa.ToXmlString( false ) ) ;
			swPrv.Close() ;
			swPrv = File.CreateText( xmlFull ) ;
			swPrv.Write( rsa.ToXmlString( true ) ) ;
			swPrv.Close() ;
		}

		public void Dispose()
		{
			if( _rsaCSP != null )
				_rsaCSP.Clear() ;
		}

		public RsaLicenseSigner( )
		{
			_rsaCSP = GetProvider( ) ;
		}

		public RsaLicenseSigner( string sFull )
		{
			_rsaCSP = FromFile( sFull ) ;
		}

		/// <summary>
		/// nUnused only separates this XML-string overload from the file-path one.
		/// </summary>
		public RsaLicenseSigner( string sXML, int nUnused )
		{
			_rsaCSP = FromXml( sXML ) ;
		}

		public void SaveKeys( string xmlPublic, string xmlFull )
		{
			WriteKeys( _rsaCSP, xmlPublic, xmlFull ) ;
		}

		/// <summary>
		/// SignData hashes with SHA-1 and signs the hash. With bAppend, the output is the Base64
		/// data, a CRLF, then the Base64 signature; these are the two parts VerifySignature takes
		/// as sin and smac.
		/// </summary>
		public string SignToBase64( byte [] baStr, bool bAppend )
		{
			SHA1CryptoServiceProvider sha = new SHA1CryptoServiceProvider() ;
			byte [] bytes = _rsaCSP.SignData( baStr, sha );
			StringWriter output = new StringWriter( CultureInfo.CurrentCulture ) ;
			string sMAC = Convert.ToBase64String( bytes ) ;
			if( bAppend )
			{
				string sRA = Convert.ToBase64String( baStr ) ;
				output.Write( sRA ) ;
				output.Write( "\r\n" ) ;
			}
			output.Write( sMAC ) ;
			output.Close( ) ;
			sha.Clear() ;
			return output.ToString() ;
		}

		public string SignStream( System.IO.Stream input, bool bAppend )
		{
			int nLen = (int) input.Length ;
			// A length that truncates to a negative int makes the checked conversion throw
			// OverflowException.
			byte [] baStr= new byte[ checked((uint)nLen) ] ;
			input.Position = 0 ;
			input.Read( baStr, 0, nLen ) ;
			return SignToBase64( baStr, bAppend ) ;
		}

		/// <summary>
		/// Returns 0 when the signature matches, leaving ec unchanged. Returns 2 with ecInvalidData
		/// on a mismatch. Returns 1 on bad Base64, no SHA-1 provider, no RSA provider, or an
		/// exception during the check.
		/// </summary>
		public int VerifySignature( string sin, string smac, ref ChartFeatures ec )
		{
			byte [] baIn, baMAC ;
			try
			{
				baIn = Convert.FromBase64String( sin ) ;
				baMAC = Convert.FromBase64String( smac ) ;
			}
			catch
			{
				ec = ChartFeatures.ecCorruptData ;
				return 1 ;
			}

			SHA1CryptoServiceProvider sha ;
			try
			{
				sha = new SHA1CryptoServiceProvider();
			}
			catch
			{
				ec = ChartFeatures.ecCorruptSHA1;
				return 1 ;
			}

			int nRet = 0 ;
			if( _rsaCSP == null )
			{
				sha.Clear() ;
				ec = ChartFeatures.ecVerifyError ;
				return 1 ;
			}
			try
			{
				byte [] hashValue = sha.ComputeHash( baIn ) ;
				// The OID names SHA-1, matching the hash computed on the line above.
				bool b = _rsaCSP.VerifyHash( hashValue, "1.3.14.3.2.26", baMAC ) ;
				if( b )
					nRet = 0 ;
				else
				{
					ec = ChartFeatures.ecInvalidData;
					nRet = 2 ;
				}
			}
			catch
			{
				ec = ChartFeatures.ecVerifyError ;
				nRet = 1 ;
			}
			sha.Clear() ;
			return nRet ;
		}
	}
}
