/*
 * Wraps a WCF duplex client proxy for IStrategyRunnerServer; each constructor passes the callback
 * context and endpoint settings to DuplexClientBase, and Server exposes the typed channel.
 */
using System.Windows.Forms;
using System.ServiceModel;

namespace StrategyRunner
{
    internal class StrategyRunnerServerChannel : DuplexClientBase<IStrategyRunnerServer>
    {
        /// <summary>
        /// Uses the contract's default endpoint configuration; the object in callbackInstance
        /// receives the service's callbacks.
        /// </summary>
        internal StrategyRunnerServerChannel(InstanceContext callbackInstance)
            : base(callbackInstance)
        {
        }

        internal StrategyRunnerServerChannel(InstanceContext callbackInstance, string endpointConfigurationName)
            : base(callbackInstance, endpointConfigurationName)
        {
        }

        internal StrategyRunnerServerChannel(InstanceContext callbackInstance, string endpointConfigurationName, string address)
            : base(callbackInstance, endpointConfigurationName, address)
        {
        }

        internal StrategyRunnerServerChannel(InstanceContext callbackInstance, string endpointConfigurationName, EndpointAddress remoteAddress)
            : base(callbackInstance, endpointConfigurationName, remoteAddress)
        {
        }

        /// <summary>
        /// Binding and address come from code, so no endpoint configuration is read.
        /// </summary>
        internal StrategyRunnerServerChannel(InstanceContext callbackInstance, System.ServiceModel.Channels.Binding binding, EndpointAddress remoteAddress)
            : base(callbackInstance, binding, remoteAddress)
        {
        }

        /// <summary>
        /// Every access returns this proxy's single base channel.
        /// </summary>
        internal IStrategyRunnerServer Server
        {
            get
            {
                return base.Channel;
            }
        }
    }
}
