using System;
using System.Text;
using System.IO;
using System.Security.Cryptography;

namespace CydaRio
{
    public class Util_BindingList_ItemBase : System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    {
        private event System.ComponentModel.PropertyChangingEventHandler PropertyChangingEvent;
        private event System.ComponentModel.PropertyChangedEventHandler PropertyChangedEvent;

        event System.ComponentModel.PropertyChangingEventHandler System.ComponentModel.INotifyPropertyChanging.PropertyChanging
        {
            add { PropertyChangingEvent += value; }
            remove { PropertyChangingEvent -= value; }
        }

        event System.ComponentModel.PropertyChangedEventHandler System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        {
            add { PropertyChangedEvent += value; }
            remove { PropertyChangedEvent -= value; }
        }

        protected void OnPropertyChanging(string propName, object newValue)
        {
            OnPropertyChanging(this, new PropertyChangingEventArgs(propName, newValue));
        }
        protected void OnPropertyChanging(string propName)
        {
            OnPropertyChanging(this, new System.ComponentModel.PropertyChangingEventArgs(propName));
        }
        public virtual void OnPropertyChanging(object sender, System.ComponentModel.PropertyChangingEventArgs arg)
        {
            System.ComponentModel.PropertyChangingEventHandler handler = PropertyChangingEvent;
            if (handler != null)
            {
                handler(sender, arg);
            }
        }
        protected void OnPropertyChanged(string propName)
        {
            OnPropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propName));
        }
        public virtual void OnPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs arg)
        {
            System.ComponentModel.PropertyChangedEventHandler handler = PropertyChangedEvent;
            if (handler != null)
            {
                handler(sender, arg);
            }
        }

    }





    public class Util_LiczbyPresudolosowe
    {
        private static Random rnd = new Random();

        public static int Losuj(int n)
        {
            if (n <= 0)
            {
                return 0;
            }
            else
            {
                return rnd.Next(n);
            }
        }
        public static int Losuj(int FromNo, int ToNo)
        {
            return rnd.Next(FromNo, ToNo);
        }
    }




    public class Util_Szyfrowanie
    {
        public static byte[] Encrypt(byte[] clearData, byte[] Key, byte[] IV)
        {

            MemoryStream ms = new MemoryStream();
            Rijndael alg = Rijndael.Create();
            alg.Key = Key;
            alg.IV = IV;
            CryptoStream cs = new CryptoStream(ms, alg.CreateEncryptor(), CryptoStreamMode.Write);
            cs.Write(clearData, 0, clearData.Length);
            cs.Close();

            return ms.ToArray();
        }
        public static string Encrypt(string clearText, string Password)
        {
            byte[] clearBytes = System.Text.Encoding.Unicode.GetBytes(clearText);
            Rfc2898DeriveBytes pdb = new Rfc2898DeriveBytes(Password, new byte[] { 0x50, 0x4C, 0x41, 0x43, 0x45, 0x48, 0x4F, 0x4C, 0x44, 0x45, 0x52, 0x30, 0x31 });
            return Convert.ToBase64String(Util_Szyfrowanie.Encrypt(clearBytes, pdb.GetBytes(32), pdb.GetBytes(16)));
        }






        public static byte[] Decrypt(byte[] cipherData, byte[] Key, byte[] IV)
        {
            MemoryStream ms = new MemoryStream();
            Rijndael alg = Rijndael.Create();
            alg.Key = Key;
            alg.IV = IV;
            CryptoStream cs = new CryptoStream(ms, alg.CreateDecryptor(), CryptoStreamMode.Write);
            cs.Write(cipherData, 0, cipherData.Length);
            cs.Close();



            return ms.ToArray();
        }
        public static string Decrypt(string cipherText, string Password)
        {
            byte[] cipherBytes = Convert.FromBase64String(cipherText);
            Rfc2898DeriveBytes pdb = new Rfc2898DeriveBytes(Password, new byte[] { 0x50, 0x4C, 0x41, 0x43, 0x45, 0x48, 0x4F, 0x4C, 0x44, 0x45, 0x52, 0x30, 0x31 });



            byte[] decryptedData = Util_Szyfrowanie.Decrypt(cipherBytes, pdb.GetBytes(32), pdb.GetBytes(16));
            return System.Text.Encoding.Unicode.GetString(decryptedData);
        }



        public static System.Security.Cryptography.CryptoStream Encrypt_CreateStream(System.IO.Stream InStream, string Password)
        {

            Rfc2898DeriveBytes pdb = new Rfc2898DeriveBytes(Password, new byte[] { 0x50, 0x4C, 0x41, 0x43, 0x45, 0x48, 0x4F, 0x4C, 0x44, 0x45, 0x52, 0x30, 0x31 });
            Rijndael alg = Rijndael.Create();
            alg.Key = pdb.GetBytes(32);
            alg.IV = pdb.GetBytes(16);
            CryptoStream EncStream = new CryptoStream(InStream, alg.CreateEncryptor(), CryptoStreamMode.Write);
            return EncStream;
        }
        public static System.Security.Cryptography.CryptoStream Decrypt_CreateStream(System.IO.Stream InStream, string Password)
        {

            Rfc2898DeriveBytes pdb = new Rfc2898DeriveBytes(Password, new byte[] { 0x50, 0x4C, 0x41, 0x43, 0x45, 0x48, 0x4F, 0x4C, 0x44, 0x45, 0x52, 0x30, 0x31 });
            Rijndael alg = Rijndael.Create();
            alg.Key = pdb.GetBytes(32);
            alg.IV = pdb.GetBytes(16);
            CryptoStream EncStream = new CryptoStream(InStream, alg.CreateDecryptor(), CryptoStreamMode.Read);
            return EncStream;
        }



        public static System.Security.Cryptography.CryptoStream AsymEncrypt_CreateStream(System.IO.Stream InStream, byte[] Modulus, byte[] Exponent)
        {
            RSACryptoServiceProvider RSA = new RSACryptoServiceProvider();
            RSA.ImportParameters(new RSAParameters() { Modulus = Modulus, Exponent = Exponent });
            return AsymEncrypt_CreateStream(InStream, RSA);
        }
        public static System.Security.Cryptography.CryptoStream AsymEncrypt_CreateStream(System.IO.Stream InStream, RSACryptoServiceProvider RSA)
        {

            RijndaelManaged alg = new RijndaelManaged();
            byte[] temp = new byte[2];
            byte[] TempData = RSA.Encrypt(alg.Key, false);
            if (TempData.Length > 65535)
            {
                throw new ArgumentOutOfRangeException("RSA Crypto key is too long!");
            }
            temp[0] = checked((byte)(TempData.Length % 256));
            temp[1] = checked((byte)(TempData.Length / 256 % 256));
            InStream.Write(temp, 0, 2);
            InStream.Write(TempData, 0, TempData.Length);
            TempData = RSA.Encrypt(alg.IV, false);
            if (TempData.Length > 65535)
            {
                throw new ArgumentOutOfRangeException("RSA Crypto vector is too long!");
            }
            temp[0] = checked((byte)(TempData.Length % 256));
            temp[1] = checked((byte)(TempData.Length / 256 % 256));
            InStream.Write(temp, 0, 2);
            InStream.Write(TempData, 0, TempData.Length);
            InStream.Flush();


            CryptoStream EncStream = new CryptoStream(InStream, alg.CreateEncryptor(), CryptoStreamMode.Write);
            return EncStream;
        }
        public static System.Security.Cryptography.CryptoStream AsymDecrypt_CreateStream(System.IO.Stream InStream, RSACryptoServiceProvider RSA)
        {

            byte[] temp = new byte[2];
            InStream.Read(temp, 0, 2);
            int length = temp[0] + temp[1] * 256;
            if (length > 65535)
            {
                throw new ArgumentOutOfRangeException("Crypto key is too long!");
            }
            byte[] TempData = new byte[length];
            InStream.Read(TempData, 0, length);

            InStream.Read(temp, 0, 2);
            length = temp[0] + temp[1] * 256;
            if (length > 65535)
            {
                throw new ArgumentOutOfRangeException("Crypto vector iv is too long!");
            }
            byte[] TempData1 = new byte[length];
            InStream.Read(TempData1, 0, length);

            RijndaelManaged alg = new RijndaelManaged();
            alg.Key = RSA.Decrypt(TempData, false);
            alg.IV = RSA.Decrypt(TempData1, false);

            CryptoStream DecStream = new CryptoStream(InStream, alg.CreateDecryptor(), CryptoStreamMode.Read);
            return DecStream;
        }




        public static void Podpis_Wykonaj(System.IO.Stream DataStream, System.IO.Stream OutStream, RSACryptoServiceProvider rsa)
        {

            // signature of the data stream
            DataStream.Position = 0;
            byte[] Sign = rsa.SignData(DataStream, new SHA1CryptoServiceProvider());

            byte[] temp = new byte[2];
            if (Sign.Length > 65535)
            {
                throw new ArgumentOutOfRangeException("Sign data is too long!");
            }
            temp[0] = checked((byte)(Sign.Length % 256));
            temp[1] = checked((byte)(Sign.Length / 256 % 256));
            OutStream.Write(temp, 0, 2);
            OutStream.Write(Sign, 0, Sign.Length);

            byte[] Buffer = new byte[1025];
            DataStream.Position = 0;
            while (true)
            {
                int DataLen = DataStream.Read(Buffer, 0, Buffer.Length);
                if (DataLen == 0)
                {
                    break;
                }
                OutStream.Write(Buffer, 0, DataLen);
            }

        }

        public static System.IO.MemoryStream Podpis_Sprawdz(System.IO.Stream DataStream, RSACryptoServiceProvider rsa)
        {
            // wyciaganie podpisu
            byte[] temp = new byte[2];
            DataStream.Read(temp, 0, 2);
            int length = temp[0] + temp[1] * 256;
            if (length > 65535)
            {
                throw new ArgumentOutOfRangeException("Sign data is too long!");
            }
            byte[] TempData = new byte[length];
            DataStream.Read(TempData, 0, length);

            MemoryStream dec = new MemoryStream();
            // wyciaganie samej tresci
            byte[] Buffer = new byte[1025];
            while (true)
            {
                length = DataStream.Read(Buffer, 0, Buffer.Length);
                if (length == 0)
                {
                    break;
                }
                dec.Write(Buffer, 0, length);
            }

            // sprawdzenie podpisu
            if (!rsa.VerifyData(dec.ToArray(), new SHA1CryptoServiceProvider(), TempData))
            {
                throw new ApplicationException(My.Resources.Resources.Util_Szyfrowanie_Podpis_Sprawdz_Wrong);
            }

            dec.Position = 0;
            return dec;
        }



        public static void GenerujNoweKluczeRSA(ref string Pryw, ref string publ)
        {

            RSACryptoServiceProvider RSA = new RSACryptoServiceProvider();
            Pryw = RSA.ToXmlString(true);

            RSAParameters Paramsy;
            Paramsy = RSA.ExportParameters(false);
            StringBuilder RSAPublicKeyDSA = new StringBuilder("dim modulus() as byte={");
            foreach (byte l in Paramsy.Modulus)
            {
                RSAPublicKeyDSA.Append(l.ToString());
                RSAPublicKeyDSA.Append(", ");
            }
            RSAPublicKeyDSA.Remove(RSAPublicKeyDSA.Length - 2, 2);
            RSAPublicKeyDSA.Append("}");
            RSAPublicKeyDSA.Append("\r\n");
            RSAPublicKeyDSA.Append("dim exponent() as byte = {");
            foreach (byte l in Paramsy.Exponent)
            {
                RSAPublicKeyDSA.Append(l.ToString());
                RSAPublicKeyDSA.Append(", ");
            }
            RSAPublicKeyDSA.Remove(RSAPublicKeyDSA.Length - 2, 2);
            RSAPublicKeyDSA.Append("}");

            publ = RSAPublicKeyDSA.ToString();
        }
    }
}
