using System.IO;
using SolveVex;
using Xunit;

public class KrdbTests
{
}
