/*
 * Runs one automatic sales import over every loaded shop. StartDownload opens a dedicated
 * connection and loads shops and parameters, InitializeDownload creates and saves a Running run
 * log, and DownloadFiles gives each shop a log row and calls DownloadFilesForShop. That method
 * skips shops ImportIsRequired reports as current, copies and converts the remote sales and
 * optional cash DBF files, and hands the row to ImportFile for per-day logging. Status, AutoLog
 * and the initialization error stay on the instance for GetResponseMessage, and events mark the
 * start and end of the run and of each shop.
 */
#region Imports

using System;
using System.IO;
using System.Linq;
using System.Threading;
using Obtaza.Common;
using Obtaza.Data.Core;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.DTS;
using Obtaza.PrideLia.PersistentObjects;
using Obtaza.PrideLia.Retail.BusinessObjects;

#endregion

namespace Obtaza.PrideLia.Retail.DTS
{
	public class AutoImportMcNetCopyService
	{
		#region Construction

		private OleDbServerConnection _connection;

		private SysShops _shops;
		private RCParameter _parameterInfo;

		private AutoImportServiceStatusEnum _status;
		private RCAutoImportLog _autoLog;
		private Exception _initializationError;

		#endregion

		#region Events

		public event ProcessStartedEventHandler ProcessStarted;

		public event ShopStartedEventHandler ShopStarted;

		public event ShopEndedEventHandler ShopEnded;

		public event ProcessEndedEventHandler ProcessEnded;

		protected void OnProcessStarted()
		{
			if (ProcessStarted != null)
			{
				ProcessStarted(this, EventArgs.Empty);
			}
		}

		/// <summary>
		/// Returns the same args so the caller can read Cancel after the handlers have run.
		/// </summary>
		protected AutoImportEventArgs OnShopStarted(AutoImportEventArgs e)
		{
			if (ShopStarted != null)
			{
				ShopStarted(this, e);
			}
			return e;
		}

		protected AutoImportEventArgs OnShopEnded(AutoImportEventArgs e)
		{
			if (ShopEnded != null)
			{
				ShopEnded(this, e);
			}
			return e;
		}

		protected void OnProcessEnded()
		{
			if (ProcessEnded != null)
			{
				ProcessEnded(this, EventArgs.Empty);
			}
		}

		#endregion

		#region Properties

		public AutoImportServiceStatusEnum Status
		{
			get { return _status; }
		}

		public RCAutoImportLog AutoLog
		{
			get { return _autoLog; }
		}

		public Exception InitializationError
		{
			get { return _initializationError; }
		}

		public bool HasInitializationError
		{
			get { return _initializationError != null; }
		}

		#endregion

		#region Service

		public void StartDownload()
		{
			try
			{
				// ProcessStarted fires before the connection opens and ProcessEnded fires in the
				// finally block, so handlers see both even when setup throws.
				OnProcessStarted();

				// A separate connection built from the shared data server's connection string; it
				// is handed to every log object and collection created during the run and is
				// disposed at the end.
				_connection = new OleDbServerConnection();
				_connection.ConnectionString = SageL50Shell.Core.Component.DataServer.ConnectionString;
				_connection.Open();

				_shops = new SysShops(_connection);
				_shops.Load();

				var parameters = new RCParameters();
				parameters.Load();
				_parameterInfo = parameters.First;

				// On a false return the run log already holds the failure and _status is
				// InitFailure; the finally block still raises ProcessEnded.
				if (!InitializeDownload())
				{
					return;
				}

				DownloadFiles();

				// Now completed the service / status will be successful or failure
				_status = (AutoImportServiceStatusEnum) _autoLog.Status;
			}
			catch (Exception ex)
			{
				// Anything thrown outside the per-shop handling, such as a failed connection open,
				// lands here as UnexpectedError, with the exception kept for GetResponseMessage.
				_status = AutoImportServiceStatusEnum.UnexpectedError;
				_initializationError = ex;

				Obtaza.PrideLia.ComponentManager.HandleErrorOfLastResort("Obtaza.PrideLia.Retail.DTS.SalesImportService.StartDownaload", ex);
			}
			finally
			{
				OnProcessEnded();

				if (_connection != null && _connection.ActiveConnection != null)
				{
					_connection.ActiveConnection.Dispose();
				}
			}
		}

		private bool InitializeDownload()
		{
			_initializationError = null;

			_autoLog = new RCAutoImportLogs(_connection).AddNew();

			try
			{
				_autoLog.AssignParallelConnection(_connection);
				_autoLog.RunBy = SageL50Shell.Core.Component.SageApplication.SageUserName;
				_autoLog.RunDate = DateTime.Now;
				_autoLog.Status = AutoImportLogStatusEnum.Running;

				_autoLog.ConnectionStarted = DateTime.Now;
				_autoLog.ConnectionEnded = DateTime.Now;

				// Runs before _status becomes Running, so it only throws when _status still reads
				// Running from an earlier call on this instance.
				ValidateNotRunning();

				_status = AutoImportServiceStatusEnum.Running;

				if (_parameterInfo.McDVPNEnabled == false)
				{
					throw new Exception("The auto import is not enabled!");
				}

				_autoLog.Update();

				return true;
			}
			catch (Exception ex)
			{
				// The failure is recorded on the log object without calling Update here, and the
				// caller stops the run.
				_initializationError = ex;
				_status = AutoImportServiceStatusEnum.InitFailure;
				_autoLog.Status = AutoImportLogStatusEnum.Failure;
				_autoLog.ResponseMessage = ex.Message;
				return false;
			}
		}

		private void DownloadFiles()
		{
			try
			{
				foreach (var shop in _shops)
				{
					RCAutoImportLogShop file = null;
					// Each shop has its own try block, so an exception in one shop is logged and
					// the loop continues with the next shop.
					try
					{
						// LogShops is first touched here; because the run log was given the
						// parallel connection, the collection loads on it, and the new row becomes
						// part of what HasFailures scans.
						file = _autoLog.LogShops.AddNew();
						file.AssignParallelConnection(_connection);

						DownloadFilesForShop(file, shop);
					}
					catch (Exception ex)
					{
						Obtaza.PrideLia.ComponentManager.HandleErrorOfLastResort("Obtaza.PrideLia.Retail.DTS.SalesImportService.StartDownload", ex);
						// file is null when AddNew itself threw, in which case there is no shop
						// row to mark.
						if (file != null)
						{
							file.Status = AutoImportLogStatusEnum.Failure;
							file.ResponseMessage = ex.Message;
							file.HelpMessage = GetHelpMessage(ex);
						}
					}
				}

				// One failed shop marks the whole run as Failure; the run is Success only when no
				// shop row is in Failure.
				if (_autoLog.LogShops.HasFailures)
				{
					_autoLog.Status = AutoImportLogStatusEnum.Failure;
					_autoLog.ResponseMessage = "PrideLiaions automated sales import has completed with errors!";
				}
				else
				{
					_autoLog.Status = AutoImportLogStatusEnum.Success;
					_autoLog.ResponseMessage = "PrideLiaions automated sales import has completed successfully";
				}
			}
			catch (Exception ex)
			{
				_autoLog.Status = AutoImportLogStatusEnum.Failure;
				_autoLog.ResponseMessage = ex.Message;
			}
			finally
			{
				_autoLog.ConnectionEnded = DateTime.Now;
				_autoLog.Update();
			}
		}

		public bool ImportIsRequired(SysShop shop)
		{
			if (AutoImport.ForceProcess) return true;

			var lastDay = new RCAutoImportLogs(_connection);
			RCAutoImportLog last = null;
			// Picks the newest run with StatusID above 1 among the last 100; during a run this
			// query executes after the current run's row has been saved with Running status.
			if (lastDay.LoadLast())
			{
				last = lastDay.First;
			}

			if (last == null) return true;

			// Counts calendar days: a last run yesterday at 23:50, checked today at 00:10, gives
			// 1, so the import is required.
			var days = (DateTime.Today - last.RunDate.Date).TotalDays;
			if (days >= 1) return true;

			var lastShops = new RCAutoImportLogShops(_connection);
			lastShops.LoadByLogID(last.AutoImportID);

			// Within the same day, a shop is imported again only if that run logged it as Failure;
			// a shop absent from that run's rows returns false.
			foreach (var lastShop in lastShops)
			{
				if (lastShop.ShopID == shop.ShopID && lastShop.Status == AutoImportLogStatusEnum.Failure)
				{
					return true;
				}
			}

			return false;
		}

		private void DownloadFilesForShop(RCAutoImportLogShop file, SysShop shop)
		{
			string tempSalesFileName = string.Empty;
			string tempCashFileName = string.Empty;

			try
			{
				// A placeholder row with "TBA" paths is saved first, so the shop appears as
				// Running before any remote work starts.
				file.AutoImportID = _autoLog.AutoImportID;
				file.ShopID = shop.ShopID;
				file.SalesFilePath = "TBA";
				file.CashFilePath = "TBA";
				file.Status = AutoImportLogStatusEnum.Running;
				file.ConnectionStarted = DateTime.Now;
				file.ConnectionEnded = file.ConnectionStarted;
				file.Update();

				if (ImportIsRequired(shop) == false)
				{
					file.Status = AutoImportLogStatusEnum.Success;
					file.SalesFilePath = "<Not Required>";
					file.CashFilePath = "<Not Required>";
					file.ResponseMessage = "Shop data is up to Date";
					file.Update();
					return;
				}

				// Handlers can cancel a single shop by setting Cancel on the event args; the shop
				// row becomes Failure and the loop moves on.
				if (OnShopStarted(new AutoImportEventArgs(shop)).Cancel)
				{
					file.Status = AutoImportLogStatusEnum.Failure;
					file.ResponseMessage = "Cancelled by user!";
					return;
				}

				AutoImportMcVPNHelper.ValidateShopConnection(shop);

				var sourceSalesFileName = GetSourceSalesFileName(shop);

				// Builds ImportPath\<ShopCode>_NetSales_<timestamp>.dbf, because argument 3
				// precedes argument 2; for shop code A1 the name starts with A1_NetSales_.
				tempSalesFileName = string.Format(@"{0}\{1}{3}_{2}.dbf", _parameterInfo.ImportPath, shop.ShopCode, DateTime.Now.ToString("yyyy.MM.hh_HH.mm"), "_NetSales");
				// File.Copy without overwrite throws when the target exists, so any earlier copy
				// with the same name is removed first.
				if (File.Exists(tempSalesFileName)) File.Delete(tempSalesFileName);
				File.Copy(sourceSalesFileName, tempSalesFileName);

				file.SalesFilePath = DBFFileConverterToCSV.ConvertDBFFile(tempSalesFileName);

				if (_parameterInfo.SplitCashLodgement && !string.IsNullOrEmpty(shop.McDVPNCashFileName))
				{
					var sourceCashFileName = GetSourceCashFileName(shop);

					tempCashFileName = string.Format(@"{0}\{1}{3}_{2}.dbf", _parameterInfo.ImportPath, shop.ShopCode, DateTime.Now.ToString("yyyy.MM.hh_HH.mm"), "_CashSheet");
					if (File.Exists(tempCashFileName)) File.Delete(tempCashFileName);
					File.Copy(sourceCashFileName, tempCashFileName);

					file.CashFilePath = DBFFileConverterToCSV.ConvertDBFFile(tempCashFileName);
				}
				else
				{
					file.CashFilePath = "<Not Implemented>";
				}

				// ImportFile reports true even when the import manager logged errors, so such
				// shops still end as Success.
				if (ImportFile(file))
				{
					file.Status = AutoImportLogStatusEnum.Success;
				}
				else
				{
					file.Status = AutoImportLogStatusEnum.Failure;
				}
			}
			catch (Exception ex)
			{
				// Temp copies are removed only on failure; DeleteFileSafe ignores empty names
				// because File.Exists returns false for them.
				DeleteFileSafe(tempSalesFileName);
				DeleteFileSafe(tempCashFileName);

				file.Status = AutoImportLogStatusEnum.Failure;
				file.ResponseMessage = ex.Message;
				file.HelpMessage = GetHelpMessage(ex);
			}
			finally
			{
				// Disconnects from the shop's address on every exit from this method, including
				// exits where no copy was attempted.
				AutoImportMcNetworking.DisconnectRemote(shop.GetIPAddress(_parameterInfo.McDVPNIPAddress));

				file.ConnectionEnded = DateTime.Now;
				file.Update();

				OnShopEnded(new AutoImportEventArgs(shop));
			}
		}

		private string GetSourceSalesFileName(SysShop shop)
		{
			string fileName = string.Empty;

			if (Obtaza.PrideLia.ComponentManager.ParameterInfo.IsDemo)
			{
				Thread.Sleep(1000);
				fileName = string.Format(@"{0}\{1}\{2}", Obtaza.PrideLia.DemoHelper.GetDemoAutoImportPath(), shop.ShopCode, shop.McDVPNSalesFileName);
			}
			else
			{
				fileName = string.Format(@"{0}\{1}\{2}", shop.GetIPAddress(_parameterInfo.McDVPNIPAddress), shop.McDVPNDataFolder, shop.McDVPNSalesFileName);
			}

			return fileName;
		}

		private string GetSourceCashFileName(SysShop shop)
		{
			string fileName = string.Empty;

			if (Obtaza.PrideLia.ComponentManager.ParameterInfo.IsDemo)
			{
				Thread.Sleep(1000);
				fileName = string.Format(@"{0}\{1}\{2}", Obtaza.PrideLia.DemoHelper.GetDemoAutoImportPath(), shop.ShopCode, shop.McDVPNCashFileName);
			}
			else
			{
				fileName = string.Format(@"{0}\{1}\{2}", shop.GetIPAddress(_parameterInfo.McDVPNIPAddress), shop.McDVPNDataFolder, shop.McDVPNCashFileName);
			}

			return fileName;
		}

		private void DeleteFileSafe(string fileName)
		{
			try
			{
				if (File.Exists(fileName))
				{
					File.Delete(fileName);
				}
			}
			catch (Exception)
			{

			}
		}

		private bool ImportFile(RCAutoImportLogShop file)
		{
			try
			{
				// The manager reads and archives the file before any day rows are written, so an
				// exception from either step leaves only the shop row's message and help text.
				var manager = AutoImport.CreateImportManager(file, _connection);
				manager.ReadFile();
				manager.MoveFilesToArchive();

				// Day rows are written in order: one summary when days were imported, then one per
				// error, then one per warning, each saved immediately.
				if (manager.ImportedDaysCount > 0)
				{
					var log = file.LogShopDays.AddNew();
					log.AutoImportLogShopID = file.AutoImportLogShopID;
					log.LogTypeID = (int)AutoImportLogShopDayType.Success;
					log.ResponseMessage = string.Format("{0} Days imported!", manager.ImportedDaysCount);
					log.Update();
				}

				foreach (var error in manager.Errors)
				{
					var log = file.LogShopDays.AddNew();
					log.AutoImportLogShopID = file.AutoImportLogShopID;
					log.LogTypeID = (int)AutoImportLogShopDayType.Error;
					log.ResponseMessage = string.Format("{1}{0}{2}", Environment.NewLine, error.Message, error.ErrorMessage);
					log.Update();
				}

				foreach (var warning in manager.Warnings)
				{
					var log = file.LogShopDays.AddNew();
					log.AutoImportLogShopID = file.AutoImportLogShopID;
					log.LogTypeID = (int)AutoImportLogShopDayType.Warning;
					log.ResponseMessage = warning.Message;
					log.Update();
				}

				if (manager.Errors.Count > 0)
				{
					file.ResponseMessage = "Completed with Errors!";
					file.HelpMessage = "Double click on the line for further error message details";
				}
				else
				{
					file.ResponseMessage = "Success";
				}

				return true;
			}
			catch (Exception ex)
			{
				file.ResponseMessage = ex.Message;
				file.HelpMessage = GetHelpMessage(ex);
				return false;
			}
		}

		private string GetHelpMessage(Exception ex)
		{
			// Checks run in order and the first match wins; only an exact IOException type matches
			// here, not a subclass.
			if (ex.GetType() == typeof(IOException) || ex.Message.Contains("1219"))
			{
				return "The application is not allowed to connect to the Restaurant folder, it seems that other connections are opened with the restaurant and multiple connections are not allowed." +
					Environment.NewLine + Environment.NewLine + "If you have the Restaurant folder mapped as a network drive, please disconnect the drive and try again.";
			}

			if (ex.Message.ToLower().Contains("the process cannot access the file"))
			{
				return "Somebody in the restaurant is using the cash file or Cash reports.\nPlease, contact the restaurant and ask the staff to escape out of the program to the main entry screen and then start the import again.";
			}

			if (ex.Message.ToLower().Contains("error: unknown, 53"))
			{
				return "Your VPN Connection is closed, start your VPN connections, enter your credentials, wait for the connection to be established successfully and then try the import again.";
			}

			if (ex.Message.ToLower().Contains("could not connect to remote drive"))
			{
				return "The application cannot get access to the shop folder, please make sure your McDonald's VPN is running and properly connected and try again. If the problem persist contact Northwind staff for support.";
			}

			if (ex.Message == "Cancelled by user!")
			{
				return "Import was cancelled by the user, you can restart it at any time or the next time the application is run";
			}

			return "This error is not expected, please read the error message carefully, if help is required please contact Northwind Support";
		}

		/// <summary>
		/// Complete and Failure return the run log's message; InitFailure and UnexpectedError
		/// return the stored exception's message, or a fixed text when none is stored.
		/// </summary>
		public string GetResponseMessage()
		{
			switch (Status)
			{
				case AutoImportServiceStatusEnum.InitFailure:
					return _initializationError == null ? "Initialization Failure" : _initializationError.Message;
				case AutoImportServiceStatusEnum.Complete:
				case AutoImportServiceStatusEnum.Failure:
					return _autoLog.ResponseMessage;

				case AutoImportServiceStatusEnum.UnexpectedError:
					return _initializationError == null ? "Unexpected Failure" : _initializationError.Message;

				default:
					return string.Format("Service Response: {0}", Status.ToString());

			}
		}

		public void ValidateNotRunning()
		{
			if (Status == AutoImportServiceStatusEnum.Running)
			{
				throw new Exception("The service is currently running!");
			}
		}

		public void ValidateRunning()
		{
			if (Status != AutoImportServiceStatusEnum.Running)
			{
				throw new Exception("The service is currently NOT running!");
			}
		}

		#endregion
	}
}
