/*
 * Declares the numeric codes the COM components use for errors, HTTP header labels, HTTP status
 * and file opening modes. Each enum carries its type-library Guid. The members cross to and from
 * COM as plain integers, so a changed value would no longer match what the components send or
 * accept.
 */
using System;
using System.Runtime.InteropServices;

namespace TormeTor
{
	/// <summary>
	/// Error codes fall into bands. ptOk is 0, and 10013 to 11004 line up with the Windows Sockets
	/// error codes of the same names. The 111xx codes are general failures, 120xx to 121xx cover
	/// parameters, protocols and proxy replies, and 14001 is zipError.
	/// </summary>
	[Guid("A5F739A1-0DD6-11D2-AAAC-0020AFFAEFB4")]
	public enum ErrorConstants
	{
		ptOk = 0,
		ptError = 11100,
		ptProtocol = 11101,
		ptFile = 11102,
		ptAbort = 11103,
		ptInvalidParam1 = 12001,
		ptInvalidParam2 = 12002,
		ptInvalidParam3 = 12003,
		ptInvalidParam4 = 12004,
		ptHttpInvalidUrl = 12005,
		ptInvalidProperty = 12009,
		ptBlocked = 12011,
		ptAuthentication = 12012,
		ptCompile = 12013,
		ptConnected = 12014,
		ptFormatError = 12015,
		ptServerError = 12016,
		ptNotFound = 12017,
		ptNotImplemented = 12018,
		ptOperationRefused = 12019,
		ptNoCertificate = 12020,
		ptInvalidMailAddress = 12021,
		ptNoSecurity = 12022,
		ptSocks4NoAcceptableMethods = 12024,
		/// <summary>
		/// SOCKS5 codes equal 12030 plus the SOCKS5 reply code. Server failure is reply 1, so 12030
		/// + 1 = 12031, and so on up to address type not supported, reply 8, giving 12038.
		/// </summary>
		ptSocks5ServerFailure = 12031,
		ptSocks5NoRuleSet = 12032,
		ptSocks5NetworkUnreachable = 12033,
		ptSocks5HostUnreachable = 12034,
		ptSocks5ConnectionRefused = 12035,
		ptSocks5TTLExpired = 12036,
		ptSocks5CommandNotSupported = 12037,
		ptSocks5AddressTypeNotSupported = 12038,
		ptSocks5AuthFailed = 12039,
		/// <summary>
		/// The SOCKS4 codes add 12000 to SOCKS4 reply codes 91, 92 and 93, giving 12091 to 12093.
		/// </summary>
		ptSocks4RequestRejected = 12091,
		ptSocks4NoIdentd = 12092,
		ptSocks4DifferentUserID = 12093,
		ptHeader = 12101,
		ptAddressInUse = 10048,
		ptAddressNotAvailable = 10049,
		ptNetworkDown = 10050,
		ptNetworkUnreachable = 10051,
		ptNetworkReset = 10052,
		ptConnectionAborted = 10053,
		ptConnectionReset = 10054,
		ptNoBufferSpace = 10055,
		ptNotConnected = 10057,
		ptTimeout = 10060,
		ptConnectionRefused = 10061,
		ptHostUnreachable = 10065,
		ptNotInitialized = 10093,
		ptHostNotFound = 11001,
		ptTryAgain = 11002,
		ptNoRecovery = 11003,
		ptNoData = 11004,
		zipError = 14001,
		ptNoAccess = 10013,
		ptOptionNotSupported = 10042
	}

	/// <summary>
	/// Header labels run without gaps from httpNull = 0 to 50. Hex and decimal literals are mixed
	/// freely, so 0x0b is simply 11.
	/// </summary>
	[Guid("998D5BC0-A0EA-11D3-9114-00105A17B608")]
	public enum HttpLabelConstants
	{
		httpNull = 0,
		httpAccept = 1,
		httpAcceptCharset = 2,
		httpAcceptEncoding = 3,
		httpAcceptLanguages = 4,
		httpAcceptRange = 5,
		httpAge = 6,
		httpAllow = 7,
		httpAuthorization = 8,
		httpCacheControl = 9,
		httpConnection = 10,
		httpContentEncoding = 0x0b,
		httpContentLanguage = 12,
		httpContentLength = 13,
		httpContentLocation = 14,
		httpContentMD5 = 15,
		httpContentRange = 0x10,
		httpContentType = 0x11,
		httpDate = 0x12,
		httpETag = 0x13,
		httpExpect = 20,
		httpExpires = 0x15,
		httpFrom = 0x16,
		httpHost = 0x17,
		httpIfMatch = 0x18,
		httpIfModifiedSince = 0x19,
		httpIfNonMatch = 0x1a,
		httpIfRange = 0x1b,
		httpIfUnmodified = 0x1c,
		httpLastModified = 0x1d,
		httpLocation = 30,
		httpMaxForwards = 0x1f,
		httpPragma = 0x20,
		httpProxyAuthenticate = 0x21,
		httpProxyAuthorizationon = 0x22,
		httpRange = 0x23,
		httpReferer = 0x24,
		httpRetryAfter = 0x25,
		httpServer = 0x26,
		httpTE = 0x27,
		httpTrailer = 40,
		httpTransferEncoding = 0x29,
		httpUpgrade = 0x2a,
		httpUserAgent = 0x2b,
		httpVary = 0x2c,
		httpVia = 0x2d,
		httpWaring = 0x2e,
		httpWWWAuthenticate = 0x2f,
		httpCookie = 0x30,
		httpSetCookie = 0x31,
		/// <summary>
		/// httpAcceptLanguage at 50 is a separate member from httpAcceptLanguages at 4, so the two
		/// are not interchangeable.
		/// </summary>
		httpAcceptLanguage = 50
	}

	/// <summary>
	/// Each member's value is the HTTP status code itself; for example, httpNotFound = 0x194 = 404.
	/// </summary>
	[Guid("16C60D70-D9A2-11D3-9131-00105A17B608")]
	public enum HttpStatusConstants
	{
		httpContinue = 100,
		httpSwitchingProtocols = 0x65,
		httpOK = 200,
		httpCreated = 0xc9,
		httpAccepted = 0xca,
		httpNonAuthoritativeInformation = 0xcb,
		httpNoContent = 0xcc,
		httpResetContent = 0xcd,
		httpPartialContent = 0xce,
		httpMultipleChoices = 300,
		httpMovedPermanently = 0x12d,
		httpFound = 0x12e,
		httpSeeOther = 0x12f,
		httpNotModified = 0x130,
		httpUseProxy = 0x131,
		/// <summary>
		/// There is no member for 306, so 0x133 (307) follows 0x131 (305) directly.
		/// </summary>
		httpTemporaryRedirect = 0x133,
		httpBadRequest = 400,
		httpUnauthorized = 0x191,
		httpPaymentRequired = 0x192,
		httpForbidden = 0x193,
		httpNotFound = 0x194,
		httpMethodNotAllowed = 0x195,
		httpNotAcceptable = 0x196,
		httpProxyAuthenticationRequired = 0x197,
		httpRequestTimeOut = 0x198,
		httpConflict = 0x199,
		httpGone = 0x19a,
		httpLengthRequired = 0x19b,
		httpPreconditionFailed = 0x19c,
		httpRequestEntityTooLarge = 0x19d,
		httpRequestURITooLarge = 0x19e,
		httpUnsupportedMediaType = 0x19f,
		httpRequestRangeNotSatisfiable = 0x1a0,
		httpExpectationFailed = 0x1a1,
		httpInternalServerError = 500,
		httpNotImplemented = 0x1f5,
		httpBadGateway = 0x1f6,
		httpServiceUnavailable = 0x1f7,
		httpGatewayTimeOut = 0x1f8,
		httpVersionNotSupported = 0x1f9
	}

	/// <summary>
	/// File modes run from 0 to 3, and createAlways is 0, so a zero or default value of this type
	/// means createAlways.
	/// </summary>
	[Guid("2C9B7380-AE63-11D3-911C-00105A17B608")]
	public enum FileModeConstants
	{
		createAlways = 0,
		createExisting = 1,
		createUnique = 2,
		createOpen = 3
	}
}
