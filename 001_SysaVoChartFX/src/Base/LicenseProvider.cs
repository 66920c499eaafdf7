/*
 * Checks licenses for chart components. A license provider reads key text from the classes-root
 * registry and splits it into a key line and detail text. A signer checks the pair, and the base64
 * key is then decoded into feature flags, dates and strings on a license object. CreateLicense
 * either reuses a saved runtime key or runs a full check, which can be retried under the public
 * key token of the code that called the component's constructor. The license object then matches a
 * WMI hardware fingerprint and applies expiry and trial rules to set Features and Status. The
 * cached license, throttle counter and hardware-checked flag are static, so every instance in the
 * process shares them.
 */
using System;
using System.IO;
using System.Text;
using Microsoft.Win32;
using System.Security;
using System.Management;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Reflection;

namespace SysaVo.ChartFX.Base
{
	internal struct LicenseHelper
	{
		/// <summary>
		/// Stays null until ActiveResources is assigned; until then every resource lookup returns
		/// null.
		/// </summary>
		private static System.Resources.ResourceSet resources;

		/// <summary>
		/// Chooses which signer resource name ValidateLicenseText passes to EnumLicenceObject for
		/// the first verification attempt.
		/// </summary>
		internal static bool UseJavaLicense=false;

		/// <summary>
		/// Writes each token byte as two lower-case hex digits, e.g. {0x0A, 0xFF} gives "0aff"; a
		/// zero-length token gives "" and a null assembly or token gives null.
		/// </summary>
		internal static string GetPublicKeyTokenHex(Assembly assembly)
		{
			if(assembly==null)
				return null;
			AssemblyName name=assembly.GetName();
			byte[] token=name.GetPublicKeyToken();
			if(token==null)
				return null;
			StringBuilder sb=new StringBuilder(token.Length);
			for(int i=0; i<token.Length; i++)
				sb.Append(token[i].ToString("x2", CultureInfo.InvariantCulture));
			return sb.ToString();
		}

		// walks the stack past the constructor of the given type and returns the first matching caller token
		internal static string GetCallerAssemblyToken(Type type, string token)
		{
			StackTrace trace=new StackTrace();
			for(int i=0; i<trace.FrameCount; i++)
			{
				StackFrame frame=trace.GetFrame(i);
				MethodBase method=frame.GetMethod();
				// Frames are scanned from the innermost outward; the first constructor declared by
				// the given type starts an inner scan of the frames outside it, and when that scan
				// ends the outer loop ends too because i has reached FrameCount.
				if(method.DeclaringType.Equals(type) && method.IsConstructor)
				{
					i++;
					for(; i<trace.FrameCount; i++)
					{
						frame=trace.GetFrame(i);
						Assembly callerAssembly=frame.GetMethod().DeclaringType.Assembly;
						string hex=GetPublicKeyTokenHex(callerAssembly);
						// With a null token, the first unsigned caller ends the search with null
						// and the first signed caller returns its hex; with a non-null token, only
						// a caller whose hex equals it is returned, so passing "" matches only an
						// assembly with a zero-length token.
						if(hex==null)
						{
							if(token==null)
								return null;
						}
						else if(token==null || token==hex)
							return hex;
					}
				}
			}
			return null;
		}

		public static ChartLicense CreateLicense(LicenseContext context, Type type, object instance, bool allowExceptions, LicenseProvider provider)
		{
			bool bFullCheck=true;
			bool bRuntime=false;
			LicenseUsageMode mode=LicenseUsageMode.Runtime;
			if(context!=null)
				mode=context.UsageMode;
			// Design time always runs the full check; at runtime a saved key from the context is
			// used instead when one exists, and a full check runs only without it.
			bFullCheck=mode==LicenseUsageMode.Designtime;

			string savedKey=null;
			if(!bFullCheck)
			{
				if(context!=null)
				{
					Assembly entryAssembly=Assembly.GetEntryAssembly();
					// No saved key is looked up when there is no entry assembly, which forces the
					// full check below.
					if(entryAssembly!=null)
						savedKey=context.GetSavedLicenseKey(type, null);
				}
				if(savedKey==null)
				{
					// Reached only at runtime, so this flag permits the caller-token retry below.
					bRuntime=mode==LicenseUsageMode.Runtime;
					bFullCheck=true;
				}
			}

			if(bFullCheck)
			{
				ChartFeatures licErrors=0;
				string sKey;
				string licenseText=ResolveLicenseText(type, provider as IFormatResolver, out sKey, ref licErrors, null);
				string callerToken=null;
				if(licenseText==null && bRuntime)
				{
					// The retry passes the caller's token to the resolver, which uses it as a
					// registry subkey under the product's license key.
					callerToken=GetCallerAssemblyToken(type, null);
					if(callerToken!=null)
						licenseText=ResolveLicenseText(type, provider as IFormatResolver, out sKey, ref licErrors, callerToken);
				}

				if(licenseText!=null)
				{
					ChartLicense license=new ChartLicense(type, licenseText, bFullCheck, 0);
					if(callerToken!=null)
					{
						// A license found through a caller token must name that same token as
						// "caller=<hex>" in its extra data; it is then marked caller-bound and its
						// KeyText is cleared, so LicenseKey returns null for it.
						if(license.ExtraData!=null && license.ExtraData.IndexOf("caller="+callerToken)!=-1)
						{
							license.Features|=ChartFeatures.CallerBound;
							license.KeyText=null;
							return license;
						}
						return null;
					}

					// A license that names any caller but was found without a caller token is
					// rejected.
					if(license.ExtraData!=null && license.ExtraData.IndexOf("caller=")!=-1)
						return null;

					// At runtime a hardware-locked license survives only if GetCallerAssemblyToken
					// with "" finds a match, which by that method's rules needs a caller with a
					// zero-length token.
					if(mode==LicenseUsageMode.Runtime && (license.Features&ChartFeatures.HardwareLocked)!=0 && GetCallerAssemblyToken(type, "")==null)
						license=null;

					// Storing the text at design time gives the runtime path a saved key to use
					// later.
					if(context!=null && mode==LicenseUsageMode.Designtime)
						context.SetSavedLicenseKey(type, licenseText);

					if(license!=null)
						return license;
				}

				if(allowExceptions)
				{
					string modeName;
					if(mode==LicenseUsageMode.Designtime)
						modeName="Design Time";
					else
						modeName="Run Time";
					throw new LicenseException(type, instance, "Couldn't get "+modeName+" license for '"+type.FullName+"'");
				}
				return null;
			}

			// A saved key is validated without the full hardware check; Validate still checks
			// hardware when the key is hardware-locked.
			return new ChartLicense(type, savedKey, false, 0);
		}

		public static System.Resources.ResourceSet ActiveResources
		{
			set
			{
				resources=value;
			}
		}

		public static object GetResourceObject(string name)
		{
			if(resources==null)
				return null;
			return resources.GetObject(name);
		}

		/// <summary>
		/// The resource name is the type's full name, a dot and the property name, e.g. type N.T
		/// with "License.txt" gives "N.T.License.txt"; a null type uses the bare property name.
		/// </summary>
		public static string GetResourceString(Type type, string propertyName)
		{
			string resName;
			resName=(type!=null)?type.FullName+"."+propertyName:propertyName;
			return (string)GetResourceObject(resName);
		}

		/// <summary>
		/// Builds a signer from the resource-held id and returns its verification code unchanged;
		/// callers treat 0 as success and 2 as a request to retry with the alternate signer.
		/// </summary>
		private static int EnumLicenceObject(string LicenceFile, Type licenseType, string sKey, string sDetail, ref ChartFeatures licErrors)
		{
			string sLicId;
			sLicId=GetResourceString(licenseType, LicenceFile);

			RsaLicenseSigner signer=new RsaLicenseSigner(sLicId, 0);
			int iRetFullMatch=signer.VerifySignature(sKey, sDetail, ref licErrors);
			signer.Dispose();
			return iRetFullMatch;
		}

		/// <summary>
		/// Expects the key line, CRLF, then customer detail, e.g. "K\r\nD" gives key "K" and detail
		/// "D"; it returns the whole input on success, and a missing CRLF sets BadFormat.
		/// </summary>
		internal static string ValidateLicenseText(Type type, string sourceKey, out string sKey, out bool bAlternateFile, ref ChartFeatures licErrors)
		{
			bAlternateFile=false;
			int index=sourceKey.IndexOf("\r\n");
			if(index==-1)
			{
				licErrors=ChartFeatures.BadFormat;
				sKey=null;
				return null;
			}

			sKey=sourceKey.Substring(0, index); //given Key

			string sCustomerDetail=sourceKey.Substring(index+2);
			int iRet=EnumLicenceObject(UseJavaLicense ? "LicenseJava.xml" : "License.xml", type, sKey, sCustomerDetail, ref licErrors);
			if (iRet == 2)
			{
				// Errors from the first attempt are cleared, so only the alternate attempt's
				// errors remain; a success here flags the alternate file, which Validate turns
				// into a 60-day trial.
				licErrors=0;
				bAlternateFile=true;
				iRet=EnumLicenceObject("SysaVo.AlternateLicense.xml", null, sKey, sCustomerDetail, ref licErrors);
			}
			if (iRet != 0)
				return null;

			// give back given license key
			return sourceKey;
		}

		/// <summary>
		/// Null from the resolver stops here; the resolver reports its reason through licErrors.
		/// </summary>
		internal static string ResolveLicenseText(Type type, IFormatResolver resolver, out string sKey, ref ChartFeatures licErrors, string extraKey)
		{
			bool bAlternateFile;
			string strEncoding=resolver.ResolveFormat(type, extraKey, ref licErrors);
			if (strEncoding == null) 
			{
				sKey=null;
				return null;
			}

			return ValidateLicenseText(type, strEncoding, out sKey, out bAlternateFile, ref licErrors);
		}
	}

	/// <summary>
	/// License class for this assembly. It validates the license text, tracks trial and expiration dates
	/// and exposes this information in a format described in ILicense interface.
	/// </summary>
	internal sealed partial class ChartLicense : System.ComponentModel.License, ILicense 
	{
		internal const string	ProductKey="a1878e2052c08dce";
		private const int		s_iVersion=6;

		/// <summary>
		/// When set, ShouldValidateNow lets only every fifth call through; static, so the count is
		/// shared by all licenses.
		/// </summary>
		internal static bool	ThrottleEnabled;

		private Type				m_type;
		internal string				KeyText;
		internal ChartFeatures		Features;
		internal ChartFeatures		Status;

		/// <summary>
		/// Trial and expiry windows are both counted in days from this date.
		/// </summary>
		private DateTime	m_dteShip; // package ship date, to calculate control expiration
		internal int			Serial;
		internal int			TrialPeriod;
		/// <summary>
		/// Zero means no expiry date; see IsExpired.
		/// </summary>
		internal int			ExpiryDays;
		/// <summary>
		/// Set to the first character of the key's type string when present; defaults to 'T'.
		/// </summary>
		internal char			Tier;
		internal string			ActiveKey;
		/// <summary>
		/// Its Near bit keeps the license enabled before expiry and its Far bit keeps it enabled
		/// after; see UpdateState.
		/// </summary>
		internal LabelPosition	Level;
		internal string			TrialKey;
		internal string			FullKey;
		internal string			Seed;
		internal string			ExtraData;
		internal string			HardwareId;
		internal static int		CheckCounter;

		/// <summary>
		/// Static: after one successful hardware match in the process, later Validate calls skip
		/// the WMI query.
		/// </summary>
		private static bool		m_bJustChecked=false;

		public ChartLicense(Type type, string sLic, bool bFullCheck, ChartFeatures licError) : this(type)
		{
			KeyText=sLic;
			// These error bits last only if Validate returns early, because a successful decode
			// resets Status.
			if(licError!=0)
				Status|=licError;
			Validate(bFullCheck);
		}

		/// <summary>
		/// Defaults: 30-day trial, tier 'T', both Level bits; Validate replaces TrialPeriod and
		/// Level once a key decodes.
		/// </summary>
		public ChartLicense(Type type)
		{
			m_type=type;
			Status=ChartFeatures.Pending;
			TrialPeriod=30;
			Tier='T';
			Level=LabelPosition.Both;
		}

		/// <summary>
		/// Header lines run up to the first empty line and the rest of the stream is the key text;
		/// a read error or no empty line leaves the license unchanged, and closing the reader also
		/// closes the stream.
		/// </summary>
		public void LoadFromStream(Stream stream)
		{
			StreamReader reader = new StreamReader(stream);
			string line=null;
			bool bWrongFile=false;

			// skip header lines up to the first empty line
			do 
			{
				try
				{
					line=reader.ReadLine();
				}
				catch
				{
					bWrongFile=true;
					break;
				}
				if(line==null)
				{
					bWrongFile=true;
					break;
				}
			} while (line.Length!=0);
			
			if(!bWrongFile)
				ApplyKey(reader.ReadToEnd());
			reader.Close();
		}

		/// <summary>
		/// Validates without the full check, so hardware is compared only for hardware-locked keys.
		/// </summary>
		public void ApplyKey(string str)
		{
			KeyText=str;
			Validate(false);
		}

		public override string LicenseKey
		{
			get 
			{
				return KeyText;
			}
		}

		public override void Dispose() {}

		// Decodes the license key and updates Features and Status.
		// No exception is thrown if checks fail.
		public void Validate(bool bFullCheck)
		{
			// Pending is set before any early return, so a key that fails to verify or decode
			// never gets Enabled from this call.
			HardwareId=null;
			Features|=ChartFeatures.Pending;
			Status|=ChartFeatures.NeedsExpirationCheck;

			if (KeyText==null)
				return;

			bool	bAlternateFile;
			ChartFeatures licErrors=0;
			string sKey;
			if(LicenseHelper.ValidateLicenseText(m_type, KeyText, out sKey, out bAlternateFile, ref licErrors)==null)
				return;

			byte[] Buffer;
			try 
			{
				Buffer = Convert.FromBase64String(sKey);
			}
			catch
			{
				return;
			}

			MemoryStream ms=new MemoryStream(Buffer, false);
			BinaryReader binaryReader=new BinaryReader(ms);

			// The layout is fixed: a version (ignored), a flag word OR'd into Features, then
			// optional fields in this exact order, each present only if its flag is set;
			// reordering any read misaligns every later field.
			binaryReader.ReadInt32();	// format version
			ChartFeatures savedFeatures=Features;
			Features|=(ChartFeatures)binaryReader.ReadInt32();
			if ((Features & ChartFeatures.WebKeyFormat) != 0)
			{
				binaryReader.ReadDouble();
				binaryReader.ReadInt32();
				binaryReader.ReadString();
				// Only web key format 1 is decoded; a later version sets Status to WebKeyFormat
				// alone and stops.
				int weblicversion=binaryReader.ReadInt32();

				if (weblicversion>1) 
				{
					Status=ChartFeatures.WebKeyFormat;
					return;
				}
				// The web flag word replaces the outer one, combined only with the flags held
				// before decoding.
				Features=savedFeatures|(ChartFeatures)binaryReader.ReadInt32();
			}

			if((Features & ChartFeatures.NoLicense)!=0)
			{
				// A NoLicense key carries only a status code after its flags.
				Status=(ChartFeatures)binaryReader.ReadInt32();
				return;
			}

			if((Features&ChartFeatures.DateLimited)!=0) 
				m_dteShip=DrawingUtils.FromOADateValue(binaryReader.ReadDouble());
			if((Features&ChartFeatures.SerialNumber)!=0)
				Serial=binaryReader.ReadInt32();
			// Without TrialDays the period becomes 0, which ILicense.Trial reports as no trial.
			if((Features&ChartFeatures.TrialDays)!=0)
				TrialPeriod=binaryReader.ReadInt32();
			else
				TrialPeriod=0;
			if((Features&ChartFeatures.RegistrationId)!=0)
				binaryReader.ReadInt32();
			if((Features&ChartFeatures.UserName)!=0)
				Seed = binaryReader.ReadString();
			if((Features&ChartFeatures.Department)!=0)
				binaryReader.ReadString();
			if((Features&ChartFeatures.ExtraData)!=0)
				ExtraData = binaryReader.ReadString();
			if((Features&ChartFeatures.CheckType)!=0)
				binaryReader.ReadInt32();
			if((Features&ChartFeatures.KeyType)!=0)
			{
				string str=binaryReader.ReadString();
				if(str!=null && str.Length>0)
					Tier=str[0];
			}
			if((Features&ChartFeatures.ExpiryDate)!=0)
				ExpiryDays=binaryReader.ReadInt32();
			else
				ExpiryDays=0;
			if((Features&ChartFeatures.Registration)!=0)
			{
				binaryReader.ReadString();
				binaryReader.ReadInt32();
			}
			if((Features&ChartFeatures.ComputerName)!=0)
				binaryReader.ReadString();
			if((Features&ChartFeatures.KeyPath)!=0)
				binaryReader.ReadString();
			if((Features&ChartFeatures.HardwareId)!=0)
				HardwareId=binaryReader.ReadString();
			if((Features&ChartFeatures.WebSite)!=0)
				binaryReader.ReadString();
			if((Features&ChartFeatures.Level)!=0)
				Level=(LabelPosition)binaryReader.ReadInt32();
			else
				Level=0;
			if((Features&ChartFeatures.TrialKey)!=0)
				TrialKey=binaryReader.ReadString();
			if((Features&ChartFeatures.FullKey)!=0)
				FullKey=binaryReader.ReadString();
			if (bAlternateFile)
			{
				TrialPeriod = 60;	// evaluation period
				Features|=ChartFeatures.DateLimited|ChartFeatures.TrialDays;
			}
			// Status is cleared and Enabled set here; UpdateState may remove Enabled again.
			Status=0;
			Features|=ChartFeatures.Enabled|ChartFeatures.NeedsExpirationCheck;

			binaryReader.Close();
			ms.Close();

			// hardware verification
			if((bFullCheck || (Features&ChartFeatures.HardwareLocked)!=0) && HardwareId!=null)
			{
				if(!m_bJustChecked)
				{
					if(!MachineIdentity.MatchHardwareId(Features, HardwareId, ref Status))
					{
						if((Features&ChartFeatures.HardwareLocked)!=0 && !bFullCheck)
							Features|=ChartFeatures.Invalid|ChartFeatures.NoLicense;
						else
						{
							Status|=ChartFeatures.HardwareId;
							return;
						}
					}
					m_bJustChecked=true;
				}
			}
			else if((Features&ChartFeatures.HardwareLocked)!=0 && HardwareId==null)
				Features|=ChartFeatures.Invalid|ChartFeatures.NoLicense;

			// test for options and expiration times
			UpdateState();
		}

		// check and set for expiration
		public void UpdateState()
		{
			// Runs only while NeedsExpirationCheck is set, and sets it again only on full success,
			// so a failed result stays fixed on later calls.
			if((Features&ChartFeatures.NeedsExpirationCheck)==0)
				return;
			Features&=~ChartFeatures.NeedsExpirationCheck;

			bool bExpired=IsExpired;
			// TrialKey is chosen first and FullKey replaces it once expired.
			if((Features & ChartFeatures.TrialKey)!=0)
				ActiveKey=TrialKey;

			if(bExpired)
				ActiveKey=FullKey;

			if(bExpired)
			{
				if((Level & LabelPosition.Far)==0)
					Features&=~ChartFeatures.Enabled;
			}
			else if((Level & LabelPosition.Near)==0)
				Features&=~ChartFeatures.Enabled;

			// The trial applies only when both flags are set, e.g. TrialPeriod 30 fails before the
			// ship date or more than 30 days after it.
			if((Features&(ChartFeatures.DateLimited | ChartFeatures.TrialDays))==(ChartFeatures.DateLimited | ChartFeatures.TrialDays) &&
				!IsWithinTrial(TrialPeriod)) 
			{
				Status=ChartFeatures.DateLimited;
				return;
			}

			if((Features&ChartFeatures.Invalid)!=0)
			{
				Status=ChartFeatures.Invalid;
				return;
			}

			Features|=ChartFeatures.NeedsExpirationCheck;
			Status=0;
		}

		public bool IsWithinTrial(int days)
		{
			DateTime t=DateTime.Now;
			// The window includes both ends and uses local time; zero days leaves only the ship
			// instant itself.
			return t >= m_dteShip && t <= m_dteShip.AddDays(days);
		}

		public bool IsExpired
		{
			get
			{
				if(ExpiryDays == 0)
					return false;
				// Expiry uses the same window from the ship date with ExpiryDays as its length.
				return !IsWithinTrial(ExpiryDays);
			}
		}

		internal string GetExtraValue(string propertyName)
		{
			// ExtraData holds "name=value" pairs separated by ';', e.g. "a=1;caller=ff" with
			// "caller" gives "ff"; the last pair runs to the end of the string.
			int index=(ExtraData != null) ? ExtraData.IndexOf($"{propertyName}=") : -1;
			if(index==-1) return null;

			int iTerm=ExtraData.IndexOf(';', index);
			if(iTerm==-1)
				iTerm=ExtraData.Length;

			index+=propertyName.Length+1;
			return ExtraData.Substring(index, iTerm-index);
		}

		internal bool CheckFingerprint(bool control, IComponent comp)
		{
			// Only controls and hardware-locked licenses query the fingerprint; HardwareLocked is
			// forced on below, so a fingerprint that cannot be read counts as a mismatch.
			if(!control && (Features&ChartFeatures.HardwareLocked)==0)
				return true;

			if((Features&ChartFeatures.Invalid)!=0)
				return false;

			ChartFeatures errors=0;
			return MachineIdentity.MatchHardwareId(Features|ChartFeatures.HardwareLocked, HardwareId, ref errors);
		}

		#region Enum Clone

		internal ChartLicense Clone()
		{
			// A shallow copy: string fields are shared and the static fields are unaffected.
			ChartLicense licence=(ChartLicense)base.MemberwiseClone();
			return licence;
		}

		internal ChartLicense CloneValidated(bool bClone, bool UI)
		{
			ChartLicense licence=bClone ? Clone() : this;
			// Only when UI is false and ShouldValidateNow returns false is Invalid cleared from
			// Status; on every other path the license is marked invalid in both Features and
			// Status.
			if(!UI && !ShouldValidateNow())
			{
				licence.Status&= ~ChartFeatures.Invalid;
				return licence;
			}

			licence.MarkInvalid();
			return licence;
		}

		internal bool IsInvalidated()
		{
			return ((Status & ChartFeatures.Invalid)!=0);
		}

		internal bool ShouldValidateNow()
		{
			if(!ThrottleEnabled)
				return true;
		
			// E.g. from a counter of 0, the next calls return false four times and then true on
			// the fifth, which also turns the throttle off.
			CheckCounter++;
			if(CheckCounter%5==0)
			{
				ThrottleEnabled=false;
				return true;
			}
			return false;
		}

		internal void MarkInvalid()
		{
			Features|=ChartFeatures.Invalid;
			Status|=ChartFeatures.Invalid;
		}

		internal void ClearInvalid()
		{
			Features&= ~ChartFeatures.Invalid;
			Status&= ~ChartFeatures.Invalid;
		}
		#endregion

		string  ILicense.Extra
		{
			get { return ExtraData; }
		}
 
		bool ILicense.Trial
		{
			get { return TrialPeriod!=0;}
		}

		bool ILicense.Expired
		{
			// Measured against TrialPeriod, not ExpiryDays, so a period of 0 reads as expired at
			// almost any time.
			get { return !IsWithinTrial(TrialPeriod);}
		}

		#region Key Generation functions
		public string ComputeActivationCode()
		{
			string ldate=Serial.ToString().PadLeft(6, '0');
			// 13*27*17 is 5967; the product and the byte multiplications below wrap around within
			// uint, and multiplication stops at the first zero byte of Seed.
			uint delta=(uint)(Serial*13*27*17);

			ASCIIEncoding enc=new ASCIIEncoding();
			byte[] rg=enc.GetBytes(Seed);
			int	i;
			for (i=0; i<rg.Length && rg[i]!=0; i++)
				delta=delta*rg[i];

			string regCode=delta.ToString().PadLeft(6, '0');

			string rgkey=Seed;
			int kk, jj=0, pos=0;

			// interweave registration ID with the computed code
			while (jj<12)
			{
				string sIn=ldate.Substring(pos,1);
				kk=rgkey.Length;
				rgkey=rgkey.Insert(kk, sIn);
				jj++;

				sIn=regCode.Substring(6-pos-1,1);
				kk=rgkey.Length;
				rgkey=rgkey.Insert(kk, sIn);
				jj++;
				pos++;
			}
			return rgkey;
		}
		#endregion Key Generation functions
	}

	/// <summary>
	/// Finds key in COM registry and creates a license instance when the chart control is being used.
	/// </summary>
	public sealed class RegistryLicenseProvider : LicenseProvider, IFormatResolver
	{
		/// <summary>
		/// Static, so a single license is shared by every provider instance and every licensed
		/// type.
		/// </summary>
		internal static ChartLicense CachedLicense;

		/// <summary>
		/// License provider called by designer or designer assisted load
		/// </summary>
		/// <param name="context">Licence context (Runtime, Designtime).</param>
		/// <param name="type">Type of the component provided the license key.</param>
		/// <param name="instance">Instance requested the license.</param>
		/// <param name="allowExceptions"></param>
		/// <returns>Licence object.</returns>
		public override System.ComponentModel.License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			// A caller-bound license has no key text, so a design-time request rebuilds it instead
			// of reusing it; a null result leaves the cache empty and the next call tries again.
			if(CachedLicense==null || ((CachedLicense.Features&ChartFeatures.CallerBound)!=0 && context.UsageMode==LicenseUsageMode.Designtime))
				CachedLicense = LicenseHelper.CreateLicense(context, type, instance, allowExceptions, this);
			else if(context!=null && context.UsageMode==LicenseUsageMode.Designtime)
				context.SetSavedLicenseKey(type, CachedLicense.LicenseKey);
			else if((CachedLicense.Features&ChartFeatures.NoLicense)!=0)
			{
				CachedLicense.Features|=ChartFeatures.Invalid;
				CachedLicense=CachedLicense.CloneValidated(true, false);
			}
			return CachedLicense;
		}

		#region LicenceProvider Registry stuff
		string IFormatResolver.ResolveFormat(Type type, string key, ref ChartFeatures errors)
		{
			// Reads the default value of HKCR\Licenses\<resource value>, or of the subkey named by
			// key when key is given. A security failure sets NoAccess, other open failures
			// AccessError, a missing key NoLicense, a null value EmptyKey, and a read or cast
			// failure CorruptKey.
			string file=LicenseHelper.GetResourceString(type, "License.txt");
			string strFile=@"Licenses\"+file;
			
			RegistryKey regKey=null;
			if (key!=null)
				strFile=strFile+@"\"+key;
			try
			{
				regKey=Registry.ClassesRoot.OpenSubKey(strFile);
			}
			catch (Exception exc)
			{
				if(exc is SecurityException)
					errors=ChartFeatures.NoAccess;
				else
					errors=ChartFeatures.AccessError;
				return null;
			}

			if(regKey==null) 
			{
				errors=ChartFeatures.NoLicense;
				return null;
			}

			string str;
			try 
			{
				str=(string)regKey.GetValue(null);
				regKey.Close();

				if(str==null)
					errors=ChartFeatures.EmptyKey;
				return str;
			}
			catch
			{
				errors=ChartFeatures.CorruptKey;
				return null;
			}
		}
		#endregion
	}

	/// <summary>
	/// Computes and compares the machine fingerprint used by hardware locked licenses.
	/// </summary>
	internal struct MachineIdentity
	{
		/// <summary>
		/// "?" is appended even when the read fails, so each property takes exactly one field, e.g.
		/// "Acme" and "X1" give "Acme?X1?".
		/// </summary>
		private static void EnumManagementObject(ManagementObject q, string sParam1, StringBuilder sb, FingerprintOptions encoding)
		{
			try 
			{
				string sParam=(string)q[sParam1];
				if((encoding & FingerprintOptions.TrimValues)!=0)
					sParam=sParam.Trim();
				sb.Append(sParam);
			}
			catch
			{
			}
			sb.Append("?");
		}

		/// <summary>
		/// Selects management objects and appends the requested properties.
		/// </summary>
		/// <param name="request">Query used to select the management objects.</param>
		/// <param name="sParam1">First property</param>
		/// <param name="sParam2">Second property</param>
		/// <param name="sb">A string for result.</param>
		/// <param name="enc">Enumeration options</param>
		/// <param name="method">Optional callback</param>
		/// <returns>The callback's result, if any.</returns>
		private static object ManagementResult(string request, string sParam1, string sParam2, StringBuilder sb, FingerprintOptions enc, WmiCallback method)
		{
			// The callback can skip an object. Without the FirstOnly bit the loop stops after the
			// first object appended; with it, every object is appended and one more "?" follows,
			// leaving an empty field that MatchHardwareId uses as the end of the list. The result
			// is the Result of the last callback.
			ManagementObjectSearcher searcher=new ManagementObjectSearcher(@"root\cimv2", request);
			WmiEventArgs args=null;
			if(method!=null) args=new WmiEventArgs();
			foreach(ManagementObject m in searcher.Get())
			{
				if(method!=null)
				{
					args.CurrentObject=m;
					method(args);
					if(args.Skip) continue;
				}
				EnumManagementObject(m, sParam1, sb, enc);
				if(sParam2!=null)
					EnumManagementObject(m, sParam2, sb, enc);
				if((enc & FingerprintOptions.FirstOnly)==0)
					break;
			}
			if((enc & FingerprintOptions.FirstOnly)!=0)
				sb.Append("?");
			searcher.Dispose();
			return (method==null) ? null : args.Result;
		}

		/// <summary>
		/// Adapters without a manufacturer or MAC address, or whose manufacturer starts with the
		/// given prefix, are skipped.
		/// </summary>
		private static void EvaluateMac(WmiEventArgs e)
		{
			string str;
			string str2;
			try
			{
				str=(string)e.CurrentObject["Manufacturer"];
				str2=(string)e.CurrentObject["MACAddress"];
			}
			catch
			{
				e.Skip=true;
				return;
			}
			e.Skip=str==null || str.Length==0 || str2==null || str2.Length==0 || str.StartsWith("VMware");
		}

		/// <summary>
		/// A failed read leaves Result as it was.
		/// </summary>
		private static void EnumOs(WmiEventArgs e)
		{
			try 
			{
				e.Result=(string)e.CurrentObject["WindowsDirectory"];
			}
			catch
			{
			}
		}

		/// <summary>
		/// Gets current Web Environment as string
		/// </summary>
		/// <returns>"Web"</returns>
		internal static string GetWebId()
		{
			return "Web";
		}

		/// <summary>
		/// Get signature string.
		/// </summary>
		/// <returns>Signature string.</returns>
		internal static string ComputeHardwareId() 
		{
			// The fingerprint is the MAC list ending in an empty field, then manufacturer, model,
			// OS serial, install date and the serial of the fixed disk named by the first two
			// characters of the Windows directory, e.g. "C:\Windows" gives "C:". Any failure
			// returns null.
			StringBuilder	sb;
			string			directoryOS=null;

			sb=new StringBuilder();
			try 
			{
				ManagementResult("select MACAddress,Manufacturer from win32_networkadapter where Manufacturer<>'Microsoft'", "MACAddress", null, sb, FingerprintOptions.FirstOnly, new WmiCallback(EvaluateMac));
				ManagementResult("select Manufacturer,Model from win32_computersystem", "Manufacturer", "Model", sb, FingerprintOptions.TrimValues, null);	// computersystem
				directoryOS=(string)ManagementResult("select WindowsDirectory,SerialNumber,InstallDate from win32_operatingsystem", "SerialNumber", "InstallDate", sb, FingerprintOptions.None, new WmiCallback(EnumOs));	// operating system
				if(directoryOS!=null)
				{
					string	str=string.Format(CultureInfo.CurrentCulture, "select VolumeSerialNumber from win32_logicaldisk where DriveType=3 and Name='{0}{1}'", directoryOS[0], directoryOS[1]);	//C:
					ManagementResult(str, "VolumeSerialNumber", null, sb, FingerprintOptions.None, null);
				}
			}
			catch
			{
				return null;
			}

			return sb.ToString();
		}

		internal static bool MatchHardwareId(ChartFeatures mode, string strKeyPath, ref ChartFeatures errors)
		{
			string 				str;

			// In web mode the stored id is compared with "Web" and no WMI query is made.
			if((mode & ChartFeatures.WebLicense)!=0)
				str=GetWebId();
			else
				str=ComputeHardwareId();

			// A fingerprint that cannot be read passes unless the mode is hardware-locked.
			if(str==null)
				return (mode & ChartFeatures.HardwareLocked)==0;

			if(str==strKeyPath)
				return true;

			// E.g. "m1?m2??Acme?X1?" splits into m1, m2, "", Acme, X1, ""; the trailing empty
			// field is not counted, so n is 5, and the first empty field puts nEnd at 2.
			string[] keyPath=strKeyPath.Split(new char[]{'?'});
			string[] curKey=str.Split(new char[]{'?'});

			int	i, n=keyPath.Length-1;
			if(keyPath[n]!="")
				n++;
			int	j, k=curKey.Length-1;
			if(curKey[k]!="")
				k++;

			int	nEnd=0, kEnd=0;
			for(i=0; i<n; i++)
				if(keyPath[i]=="")	{nEnd=i; break;}
			for(i=0; i<k; i++)
				if(curKey[i]=="")	{kEnd=i; break;}

			// find any match
			for(i=0; i<nEnd; i++)
			{
				string	p=keyPath[i];
				for(j=0; j<kEnd; j++)
					if(p==curKey[j])
						return true;
			}

			int nBits=1;
			// Fields after the list are compared in pairs, ignoring case; the first mismatch adds
			// its 1-based position shifted left by 20 to errors, e.g. model gives 2<<20, and extra
			// fields on the longer side are not compared.
			for(i=nEnd+1, j=kEnd+1; i<n && j<k; i++, j++)
			{
				if(string.Compare(keyPath[i],curKey[j], true)!=0)
				{
					errors|=(ChartFeatures)(nBits<<20);
					return false;
				}
				nBits++;
			}

			return true;
		}

		/// <summary>
		/// The callback reads CurrentObject, sets Skip to leave that object out, and puts its value
		/// in Result for ManagementResult to return.
		/// </summary>
		private class WmiEventArgs : System.EventArgs
		{
			// input
			internal ManagementObject CurrentObject;
			internal bool Skip;

			// output
			internal object Result;
		}

		/// <summary>
		/// FirstOnly makes ManagementResult append every object plus a terminator, and TrimValues
		/// trims each value before it is appended.
		/// </summary>
		private enum FingerprintOptions
		{
			None = 0,
			FirstOnly = 1,
			TrimValues = 2,
		}

		private delegate void WmiCallback(WmiEventArgs e);
	}
}
