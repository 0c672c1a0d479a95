using System.Runtime.CompilerServices;

// Mono's SerialPort never raises DataReceived, so the tests and the example call ToledoDevice's handler themselves.
[assembly: InternalsVisibleTo("SharpBal.Tests")]
[assembly: InternalsVisibleTo("SharpBal.Example")]
