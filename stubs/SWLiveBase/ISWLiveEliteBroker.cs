// Stand-in for the service contract of the outside broker bridge (assembly SWLiveBase), which
// can't be had here. 003's CSWLiveEliteBrokerChannel names the contract but no code calls an
// operation of it, so it declares none.
using System.ServiceModel;

namespace SWLiveBase
{
    [ServiceContract]
    public interface ISWLiveEliteBroker
    {
    }
}
