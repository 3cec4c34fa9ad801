using System.Data.SqlClient;
using System.Data.OleDb;
using OmniVest;
using TELDAREL;
using DrasaDex;
using Microsoft.CSharp;
using System.CodeDom.Compiler;
using System.Windows.Forms;

namespace TELDAREL
{
}
