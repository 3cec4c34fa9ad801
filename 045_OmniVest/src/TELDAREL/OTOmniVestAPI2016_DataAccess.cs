using System.ServiceModel;
using System.Data.SqlClient;
using DrasaDex;
using TELDAREL;
using OmniVest;
using Microsoft.CSharp;
using System.CodeDom.Compiler;
using System.Windows.Forms;

namespace TELDAREL
{
}
