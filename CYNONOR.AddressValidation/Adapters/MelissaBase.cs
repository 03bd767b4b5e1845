/*
 * Base class for adapters that hold one COM object of type T, supplying a data-file path and
 * license and releasing the object on Dispose. Both constructors end by calling the virtual
 * Initialize, which subclasses override to create _melissa. That override therefore runs before
 * any subclass constructor body.
 */
using System;
using System.Runtime.InteropServices;
using Base = CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Adapters
{
	[Serializable]
	public abstract class MelissaBase<T> : IDisposable where T: class
	{
		private bool _disposed;

		protected string _dataFiles = string.Empty;
		protected string _license = string.Empty;
		protected T _melissa = null;

		public MelissaBase()
		{
			// In this constructor _dataFiles still holds its empty initial value, so the path and
			// license are always read from configuration.
			ConfigurationGet();
			Initialize();
		}

		public MelissaBase(string DataFilesPath)
		{
			// This overload sets only the path, so the license stays empty because configuration
			// is not read.
			_dataFiles = DataFilesPath;
			Initialize();
		}

		private void ConfigurationGet()
		{
			if (string.IsNullOrEmpty(_dataFiles))
			{
				_dataFiles = Base.AddressValidationConfig.GetSetting("MelissaAddrFilesPath");
				_license = Base.AddressValidationConfig.GetSetting("MelissaAddrLicense");
			}
		}

		protected virtual void Initialize() { }

		private void Dispose(bool DisposeManagedResources)
		{
			if (!_disposed)
			{
				if (DisposeManagedResources)
				{
					if (_melissa != null)
					{
						// The COM object is released only on an explicit Dispose; the finalizer
						// marks the instance disposed without releasing it.
						Marshal.ReleaseComObject(_melissa);
						_melissa = null;
					}
				}
				_disposed = true;
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		~MelissaBase()
		{
			Dispose(false);
		}

	}
}
