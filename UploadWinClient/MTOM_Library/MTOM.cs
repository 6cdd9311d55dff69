/*
 * Typed SOAP client for the DMS service, built on SoapHttpClientProtocol. Each method packs its
 * arguments into an object array in parameter order, calls Invoke with the operation name, and
 * casts element 0 of the returned array to its own return type. Void operations ignore the result.
 * A SOAP fault surfaces as an exception from Invoke, so callers see failures as exceptions. The
 * chunk operations work together: UploadChunk writes bytes at an offset, GetFileSize reports how
 * many bytes the service holds, DownloadChunk reads from an offset, and GetFileHash lets a caller
 * compare the whole file.
 */
using System.ComponentModel;
using System.Data;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;

namespace MTOM_Library.MtomWebService
{
	/// <summary>
	/// Client of the DMS web service: one SOAP 1.1 document/literal call per method. Callers set
	/// Url, and a CookieContainer before Connect so the session cookie goes with later calls.
	/// </summary>
	[DesignerCategory("code")]
	[WebServiceBinding(Name = "MTOMSoap", Namespace = "http://tempuri.org/")]
	public class MTOM : SoapHttpClientProtocol
	{
		/// <summary>
		/// One namespace shared by every attribute, so request and response wrapper elements always
		/// match the binding.
		/// </summary>
		const string Ns = "http://tempuri.org/";

		public MTOM()
		{
		}

		[SoapDocumentMethod("http://tempuri.org/Ping", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public void Ping()
		{
			// An operation with no parameters still needs an empty argument array, not null.
			this.Invoke("Ping", new object[0]);
		}

		[SoapDocumentMethod("http://tempuri.org/Connect", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public string Connect(string user, string password)
		{
			// Array order must follow the parameter list. Invoke serializes the values by position
			// against the method's parameters, so swapping user and password would send each value
			// under the other's element.
			object[] results = this.Invoke("Connect", new object[] { user, password });
			// Element 0 is the operation's single result; the cast is to the type this method
			// declares.
			return (string)results[0];
		}

		[SoapDocumentMethod("http://tempuri.org/DMS_GetNomMetadate", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public DataSet DMS_GetNomMetadate()
		{
			object[] results = this.Invoke("DMS_GetNomMetadate", new object[0]);
			// The service's result is returned as a DataSet; the tests read its first table by
			// column name, for example GUIDFile and Denumire.
			return (DataSet)results[0];
		}

		[SoapDocumentMethod("http://tempuri.org/DMS_UpdateNomMetadate", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public bool DMS_UpdateNomMetadate(string xml)
		{
			object[] results = this.Invoke("DMS_UpdateNomMetadate", new object[] { xml });
			// Unboxing must match exactly: the deserialized value is a bool, so the direct cast
			// holds.
			return (bool)results[0];
		}

		[SoapDocumentMethod("http://tempuri.org/GetDMSMetadate", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public DataSet GetDMSMetadate(string GUIDFile)
		{
			object[] results = this.Invoke("GetDMSMetadate", new object[] { GUIDFile });
			return (DataSet)results[0];
		}

		[SoapDocumentMethod("http://tempuri.org/GetDMS_UserGrp_For_FileFolder", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public DataSet GetDMS_UserGrp_For_FileFolder(string GUIDFile, int IdFolder)
		{
			// IdFolder is sent as a boxed int, matching the int parameter it serializes against.
			object[] results = this.Invoke("GetDMS_UserGrp_For_FileFolder", new object[] { GUIDFile, IdFolder });
			return (DataSet)results[0];
		}

		[SoapDocumentMethod("http://tempuri.org/GetDMS_Drepturi_For_FileFolder", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public DataSet GetDMS_Drepturi_For_FileFolder(string GUIDFile, int IdFolder, int IdUser, int IdGrup)
		{
			object[] results = this.Invoke("GetDMS_Drepturi_For_FileFolder", new object[] { GUIDFile, IdFolder, IdUser, IdGrup });
			return (DataSet)results[0];
		}

		[SoapDocumentMethod("http://tempuri.org/ADD_UserGrpRights_To_FileFolder", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public void ADD_UserGrpRights_To_FileFolder(int IdGrup, int IdUser, string GUIDFile, int IdFolder, string xml)
		{
			// Nothing is returned, but a fault from the service still raises from Invoke.
			this.Invoke("ADD_UserGrpRights_To_FileFolder", new object[] { IdGrup, IdUser, GUIDFile, IdFolder, xml });
		}

		[SoapDocumentMethod("http://tempuri.org/GetDMS_UserGrp", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public DataSet GetDMS_UserGrp()
		{
			object[] results = this.Invoke("GetDMS_UserGrp", new object[0]);
			return (DataSet)results[0];
		}

		[SoapDocumentMethod("http://tempuri.org/GetDMSFiles", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public DataSet GetDMSFiles(string filter)
		{
			// The tests pass an empty filter to list every file.
			object[] results = this.Invoke("GetDMSFiles", new object[] { filter });
			return (DataSet)results[0];
		}

		[SoapDocumentMethod("http://tempuri.org/DMS_SaveMetadate", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public bool DMS_SaveMetadate(string GUIDFile, string xml)
		{
			object[] results = this.Invoke("DMS_SaveMetadate", new object[] { GUIDFile, xml });
			return (bool)results[0];
		}

		[SoapDocumentMethod("http://tempuri.org/GetFileSize", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public long GetFileSize(string GUIDFile)
		{
			object[] results = this.Invoke("GetFileSize", new object[] { GUIDFile });
			// The cast unboxes to long and needs exactly a long. The tests treat this value as the
			// byte count held, for example 1500 after one 1500-byte chunk.
			return (long)results[0];
		}

		[SoapDocumentMethod("http://tempuri.org/UploadChunk", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public void UploadChunk(string GUIDFile, int IdFolder, string FileName, long Offset, [System.Xml.Serialization.XmlElement(DataType = "base64Binary")] byte[] Buffer)
		{
			// Offset places Buffer in the file. One call at offset 0 stores a whole small file,
			// and the transfer tests see 10240-byte steps. The XmlElement attribute sends the
			// bytes as base64 text.
			this.Invoke("UploadChunk", new object[] { GUIDFile, IdFolder, FileName, Offset, Buffer });
		}

		[SoapDocumentMethod("http://tempuri.org/DownloadChunk", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		[return: System.Xml.Serialization.XmlElement(DataType = "base64Binary")]
		public byte[] DownloadChunk(string GUIDFile, long Offset, int BufferSize)
		{
			// BufferSize caps how many bytes come back from Offset; the reply arrives as base64
			// and is decoded into the array.
			object[] results = this.Invoke("DownloadChunk", new object[] { GUIDFile, Offset, BufferSize });
			return (byte[])results[0];
		}

		[SoapDocumentMethod("http://tempuri.org/GetFileHash", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public string GetFileHash(string GUIDFile)
		{
			// The tests compare this value with the lowercase hex MD5 of the local file, so that
			// is the format expected.
			object[] results = this.Invoke("GetFileHash", new object[] { GUIDFile });
			return (string)results[0];
		}
	}
}
