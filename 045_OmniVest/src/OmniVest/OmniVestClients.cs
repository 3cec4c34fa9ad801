/*
 * Provides the two WCF duplex client proxies, one for each service contract. Each constructor
 * passes a callback InstanceContext and optional endpoint details to DuplexClientBase, and the
 * object in that context receives the calls the server makes back. Callers use the Server property
 * to get the typed channel for outgoing calls. Only the server proxy's address-and-timeout
 * constructor changes binding timeouts; the other constructors keep whatever the configuration or
 * the given binding sets.
 */
using System;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.ServiceModel.Channels;
using TELDAREL;
using DrasaDex;

namespace OmniVest
{
    internal class OmniVestServerChannel : DuplexClientBase<IOmniVestServer>
    {
        internal OmniVestServerChannel(InstanceContext callbackInstance)
            : base(callbackInstance)
        {
        }

        internal OmniVestServerChannel(InstanceContext callbackInstance, string endpointConfigurationName)
            : base(callbackInstance, endpointConfigurationName)
        {
        }

        /// <summary>
        /// The named endpoint configuration supplies the binding, and the address string replaces
        /// its configured address.
        /// </summary>
        internal OmniVestServerChannel(InstanceContext callbackInstance, string endpointConfigurationName, string address, TimeSpan timeout)
            : base(callbackInstance, endpointConfigurationName, address)
        {
            // A single span is applied to opening the channel, to sending each message and to the
            // receive timeout. It therefore bounds both outgoing calls and how long the binding
            // waits for incoming messages.
            Endpoint.Binding.OpenTimeout = timeout;
            Endpoint.Binding.ReceiveTimeout = timeout;
            Endpoint.Binding.SendTimeout = timeout;
        }

        internal OmniVestServerChannel(InstanceContext callbackInstance, string endpointConfigurationName, EndpointAddress remoteAddress)
            : base(callbackInstance, endpointConfigurationName, remoteAddress)
        {
        }

        internal OmniVestServerChannel(InstanceContext callbackInstance, Binding binding, EndpointAddress remoteAddress)
            : base(callbackInstance, binding, remoteAddress)
        {
        }


        /// <summary>
        /// Returns the base class's typed Channel, so calls made through it use this proxy's
        /// connection, and replies or callbacks go to the InstanceContext given at construction.
        /// </summary>
        internal IOmniVestServer Server
        {
            get { return Channel; }
        }
    }

    internal class OmniVestPublisherServerChannel : DuplexClientBase<IOmniVestPublisherServer>
    {
        internal OmniVestPublisherServerChannel(InstanceContext callbackInstance)
            : base(callbackInstance)
        {
        }

        internal OmniVestPublisherServerChannel(InstanceContext callbackInstance, string endpointConfigurationName)
            : base(callbackInstance, endpointConfigurationName)
        {
        }

        internal OmniVestPublisherServerChannel(InstanceContext callbackInstance, string endpointConfigurationName, string address)
            : base(callbackInstance, endpointConfigurationName, address)
        {
        }

        internal OmniVestPublisherServerChannel(InstanceContext callbackInstance, string endpointConfigurationName, EndpointAddress remoteAddress)
            : base(callbackInstance, endpointConfigurationName, remoteAddress)
        {
        }

        internal OmniVestPublisherServerChannel(InstanceContext callbackInstance, Binding binding, EndpointAddress remoteAddress)
            : base(callbackInstance, binding, remoteAddress)
        {
        }


        /// <summary>
        /// Exposes the publisher contract's typed channel in the same way as the server proxy does.
        /// </summary>
        internal IOmniVestPublisherServer Server
        {
            get { return Channel; }
        }
    }
}
