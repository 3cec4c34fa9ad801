/*
 * Wraps the WCF duplex client for the ISWLiveEliteBroker contract, so callers can invoke broker
 * operations while server-initiated calls arrive on a supplied callback object.
 */
using System.ServiceModel;

using SWLiveBase;

namespace OTBrokerageUtility2016
{
    internal class CSWLiveEliteBrokerChannel : DuplexClientBase<ISWLiveEliteBroker>
    {
        /// <summary>
        /// The InstanceContext carries the object that handles calls the service makes back to this
        /// client.
        /// </summary>
        internal CSWLiveEliteBrokerChannel(InstanceContext callbackInstance)
            : base(callbackInstance)
        { }

        /// <summary>
        /// Reads binding and address from the named endpoint in the application configuration.
        /// </summary>
        internal CSWLiveEliteBrokerChannel(InstanceContext callbackInstance, string endpointConfigurationName)
            : base(callbackInstance, endpointConfigurationName)
        { }

        internal CSWLiveEliteBrokerChannel(InstanceContext callbackInstance, string endpointConfigurationName, string address)
            : base(callbackInstance, endpointConfigurationName, address)
        { }

        internal CSWLiveEliteBrokerChannel(InstanceContext callbackInstance, string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress)
            : base(callbackInstance, endpointConfigurationName, remoteAddress)
        { }

        /// <summary>
        /// Needs no configuration file, since binding and address are given in code.
        /// </summary>
        internal CSWLiveEliteBrokerChannel(InstanceContext callbackInstance, System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress)
            : base(callbackInstance, binding, remoteAddress)
        { }

        /// <summary>
        /// Calls made through this proxy go over the duplex channel.
        /// </summary>
        internal ISWLiveEliteBroker Server
        {
            get
            {
                return base.Channel;
            }
        }
    }
}
