using System.Runtime.CompilerServices;

// The library's tests check its internal tables and helpers.
[assembly: InternalsVisibleTo("ObroVik.MSO.Tests")]
