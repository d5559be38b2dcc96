/*
 * Static helpers convert an object to a file, byte array or string and back, using
 * BinaryFormatter, SoapFormatter or XmlSerializer. Each file method opens its stream, makes one
 * formatter call and closes the stream in a finally block, so an exception from the formatter
 * still releases the file handle. The in-memory variants work on byte arrays or strings, and only
 * the XML format has a string round trip.
 */
using System;
using System.IO;
using System.Xml.Serialization;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Soap;
using System.Runtime.Serialization.Formatters.Binary;

namespace de.drarerex
{
    public class SerializationHelper
    {
        //Binär Serialisieren
        public static void Bin_Serialize(object o, string datei)
        {
            BinaryFormatter myBinFormatter = new BinaryFormatter();
            // FileMode.Create truncates an existing file, and FileShare.None keeps other handles
            // out until the stream is closed.
            FileStream myFileStream = new FileStream(datei, FileMode.Create, FileAccess.Write, FileShare.None);
            try
            {
                myBinFormatter.Serialize(myFileStream, o);
            }
            finally
            {
                myFileStream.Close();
            }
        }

        public static byte[] Bin_Serialize(object o)
        {
            BinaryFormatter myBinFormatter = new BinaryFormatter();
            MemoryStream myMemoryStream = new MemoryStream();
            myBinFormatter.Serialize(myMemoryStream, o);
            myMemoryStream.Close();
            // Calling ToArray after Close is fine, because MemoryStream.ToArray still returns the
            // written bytes once the stream is closed.
            return myMemoryStream.ToArray();
        }

        //Binär Deserialisieren
        public static object Bin_Deserialize(string datei)
        {
            BinaryFormatter myBinFormatter = new BinaryFormatter();
            FileStream myFileStream = new FileStream(datei, FileMode.Open);
            try
            {
                return myBinFormatter.Deserialize(myFileStream);
            }
            finally
            {
                myFileStream.Close();
            }
        }

        public static object Bin_Deserialize(byte[] ba)
        {
            BinaryFormatter myBinFormatter = new BinaryFormatter();
            // The stream wraps the given array and starts at position 0, so deserialization reads
            // the array from its first byte.
            MemoryStream myMemoryStream = new MemoryStream(ba);
            object o = myBinFormatter.Deserialize(myMemoryStream);
            myMemoryStream.Close();
            return o;
        }


        //XML Serializieren
        public static void Soap_Serialize(object o, string datei)
        {
            SoapFormatter myFormatter = new SoapFormatter();
            FileStream myFileStream = new FileStream(datei, FileMode.Create, FileAccess.Write, FileShare.None);
            try
            {
                myFormatter.Serialize(myFileStream, o);
            }
            finally
            {
                myFileStream.Close();
            }
        }

        //XML Deserialisieren
        public static object Soap_Deserialize(string datei)
        {
            SoapFormatter myFormatter = new SoapFormatter();
            FileStream myFileStream = new FileStream(datei, FileMode.Open);
            try
            {
                return myFormatter.Deserialize(myFileStream);
            }
            finally
            {
                myFileStream.Close();
            }
        }		

        //XML Serializieren
        public static void Xml_Serialize(object obj, string datei)
        {
            // The serializer is built from the runtime type, so a derived object is written as its
            // own type, and a null obj throws at GetType.
            XmlSerializer serializer = new XmlSerializer(obj.GetType());
            StreamWriter outputFile = new StreamWriter(datei);
            try
            {
                serializer.Serialize(outputFile, obj);
            }
            finally
            {
                outputFile.Close();
            }
        }

        //XML Deserialisieren
        public static object Xml_Deserialize(System.Type t, string datei)
        {
            StreamReader sr = new StreamReader(datei);
            // The type t must match the root element of the file, or Deserialize throws an
            // InvalidOperationException.
            XmlSerializer serializer = new XmlSerializer(t);
            try
            {
                return serializer.Deserialize(sr);
            }
            finally
            {
                sr.Close();
            }
        }

        /// <summary>
        /// Serialisiert ein Datenobjekt in eine Zeichenkette im XML-Format
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public static string Xml_Serialize(object obj)
        {
            XmlSerializer serializer = new XmlSerializer(obj.GetType());
            MemoryStream ms = new MemoryStream();
            serializer.Serialize(ms, obj);
            StreamReader r= new StreamReader(ms);
            // Serialize leaves the position at the end of the stream, so without this rewind
            // ReadToEnd would return an empty string.
            r.BaseStream.Seek(0,SeekOrigin.Begin);            
            return r.ReadToEnd();
        }

        //MemoryStream in String konvertieren
        public static string MS_To_String(MemoryStream ms)
        {
            string StringMessage=string.Empty;

            byte[] stringRep=ms.ToArray();
            foreach(byte b in stringRep)
            {
                // Each byte becomes one char, so multi-byte text is not decoded, and a UTF-8 "ä"
                // (0xC3 0xA4) comes out as two chars; repeated concatenation also makes the cost
                // grow with the square of the length.
                StringMessage += (char)b;
            }
            return StringMessage;
        }
        
        //Xml_Deserialisierung basierend auf einer Zeichenkette
        public static object Xml_Deserialize_String(System.Type t, string s)
        {
            object ret;
            MemoryStream ms = new MemoryStream();
            StreamWriter sw = new StreamWriter(ms);
            sw.BaseStream.Seek(0,SeekOrigin.End);
            // WriteLine adds a newline after the XML, and the XML reader treats it as trailing
            // whitespace.
            sw.WriteLine(s);
            // Closing the writer flushes its buffer into ms and also closes ms, which is why the
            // bytes are then copied with ToArray into a new stream at position 0.
            sw.Close();
            ms= new MemoryStream(ms.ToArray());
            XmlSerializer serializer = new XmlSerializer(t);
            ret = serializer.Deserialize(ms); 
            ms.Close();
            return ret;
        }
    }
}
