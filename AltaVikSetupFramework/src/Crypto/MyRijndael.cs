/*
 * Wraps a DES provider that encrypts and decrypts byte arrays. The key, IV, last plaintext and
 * last ciphertext are kept as instance state, which the properties expose. The constructor draws a
 * random key and IV. Encrypt uses those, or the ones given to SetCrypting, and appends an 11-byte
 * marker to the ciphertext. Decrypt takes a key and IV as arguments, stores them, strips the
 * marker and decrypts. CEncrypt and CEncryptString encrypt with a key and IV from the caller and
 * leave the stored state unchanged.
 */
using System;
using System.IO;
using System.Security.Cryptography;

namespace AltaVik.SetupFramework.Crypto
{
	/// <summary>
	/// This class is a wrapper for the 'DES' encryption algorithm. The class 
	/// will generate the encryption key and IV automatically and can be used to
	/// encrypt and decrypt data based on them
	/// </summary>
	public class MyRijndael
	{
		// Used to generate a key and IV and encrypt the data
		private DESCryptoServiceProvider _alg = new DESCryptoServiceProvider();

		/// <summary>
		/// After construction these hold generated 8-byte DES values, but SetCrypting and Decrypt
		/// replace them with whatever arrays the caller passes.
		/// </summary>
		private byte[]	       _key;
		private byte[]	       _IV;
		/// <summary>
		/// These stay null until the first Encrypt or Decrypt, so reading a Base64 property before
		/// then throws ArgumentNullException.
		/// </summary>
		private byte[]	       _encrypted;
		private byte[]	       _decrypted;

		public MyRijndael(){
			
			_alg.GenerateKey();
			_key = _alg.Key;
			_alg.GenerateIV();
			_IV = _alg.IV;
		}

		/// <summary>
		/// The IV comes first and the key second; the arrays are stored by reference, not copied.
		/// </summary>
		public void SetCrypting(byte[] IV, byte[] key)
		{
			_key = key;
			_IV = IV;
		}

		#region Properties

		public string Base64Key {
			get{return System.Convert.ToBase64String(_key);}
		}

		public string Base64IV {
			get{return System.Convert.ToBase64String(_IV);}
		}

		public string Base64Encrypted {
			get{return System.Convert.ToBase64String(_encrypted);}
		}

		public string Base64Decrypted {
			get{return System.Convert.ToBase64String(_decrypted);}
		}

		public byte[] Encrypted {
			get{return _encrypted;}
		}

		public byte[] Decrypted {
			get{return _decrypted;}
		}

		public byte[] IV {
			get{return _IV;}
		}

		public byte[] Key {
			get{return _key;}
		}

		#endregion
		
		#region Encryption/Decryption functions
		// Encryption is done with class key within the same class instance that was used to encrypt data
		// Decryption is done with passed key and IV.
		public void  Encrypt (byte[] message)
		{
			// The plaintext is kept as _decrypted, so Decrypted returns the input after Encrypt.
			_decrypted = message;
			EncryptInternally();
		}

		public void Decrypt(byte[] message, byte[] IV, byte[] key)
		{
			_encrypted = message;
			_IV = IV;
			_key = key; 
			this.DecryptInternally();
		}

		public void DecryptInternally()
		{
			MemoryStream  ms = null;
			CryptoStream  cs = null;

			try
			{
				// The last 11 bytes are dropped without being checked; input shorter than 11 bytes
				// gives a negative array length and throws.
				byte[] encrypt = RemoveQFS(_encrypted);
				ICryptoTransform desdecrypt = _alg.CreateDecryptor(_key, _IV);
				ms = new MemoryStream(encrypt);
				cs = new CryptoStream(ms, desdecrypt, CryptoStreamMode.Read);
				
				// Plaintext is never longer than the padded ciphertext, so this size is enough;
				// the array is then shrunk to the count Read returned, e.g. 8 ciphertext bytes
				// holding 5 bytes of text end as a 5-element array.
				_decrypted = new Byte[encrypt.Length];
				Array.Resize(ref _decrypted, cs.Read(_decrypted, 0, encrypt.Length));
			}
			finally
			{
				if (cs != null)
				{
					cs.Close();
				}
				if (ms != null) 
				{
					ms.Close();
				}
			}
		}

		private void EncryptInternally()
		{
			MemoryStream  ms = null;
			CryptoStream  cs = null;

			try
			{
				ICryptoTransform desencrypt = _alg.CreateEncryptor(_key, _IV);
				ms = new MemoryStream();
				cs = new CryptoStream(ms, desencrypt, CryptoStreamMode.Write);
			
				byte[] copy = new byte[_decrypted.Length];
				_decrypted.CopyTo(copy, 0);
				cs.Write(copy, 0, copy.Length);
				// This writes the padded last block; without it the final block would not reach
				// ms.
				cs.FlushFinalBlock();

				_encrypted = ms.ToArray();
				AppendQFS(ref _encrypted);
			}
			finally
			{
				if (cs != null) 
				{
					cs.Close();
				}
				if (ms != null) 
				{
					ms.Close();
				}
			}
		}
		#endregion

		private void ConfigureAlg()
		{
		}

		/// <summary>
		/// Grows arr by one zero byte plus the UTF-16 bytes of the marker text (5 characters, 10
		/// bytes). For example, 16 ciphertext bytes become 27, and index 16 keeps the zero of the
		/// new array.
		/// </summary>
		private void AppendQFS(ref byte[] arr)
		{
			byte[] name = System.Text.Encoding.Unicode.GetBytes("#QFS#");

			byte[] arrCpy = new byte[arr.Length];
			Array.Copy(arr, arrCpy, arr.Length);

			arr = new byte[arrCpy.Length + name.Length + 1];
			Array.Copy(arrCpy, 0, arr, 0, arrCpy.Length);
			Array.Copy(name, 0, arr, arrCpy.Length+1, name.Length);
		}
		
		private byte[] RemoveQFS(byte[] arr)
		{
			byte[] name = System.Text.Encoding.Unicode.GetBytes("#QFS#");
			
			// This relies on the layout AppendQFS writes and only cuts off the last name.Length +
			// 1 bytes.
			byte[] withoutMarker = new byte[arr.Length - name.Length - 1];

			Array.Copy(arr, withoutMarker, arr.Length - name.Length -1);
			
			return withoutMarker;
		}

		/// <summary>
		/// Encrypts with the given key and IV through the shared provider, but sets no instance
		/// field and adds no marker.
		/// </summary>
		public byte[] CEncrypt(byte[] data, byte[]IV, byte[]KEY)
		{
			MemoryStream ms = new MemoryStream();
			CryptoStream encStream = new CryptoStream(ms, _alg.CreateEncryptor(KEY, IV),CryptoStreamMode.Write);
			encStream.Write(data, 0, data.Length);
			encStream.FlushFinalBlock();
			encStream.Close();
			
			return ms.ToArray();
		}

		public string CEncryptString(string data, byte[]IV, byte[]KEY)
		{
			byte[] arr = CEncrypt(System.Text.Encoding.Unicode.GetBytes(data), IV, KEY);
			// The marker is added before Base64 encoding, so the decoded bytes can go to Decrypt
			// with the same IV and key; the recovered plaintext is UTF-16 text.
			AppendQFS(ref arr);

			return System.Convert.ToBase64String(arr);
		}
	}
}
