-- MCEGold database schema (T-SQL, as SQL Server takes it). The program's default database
-- (Datasync\db\default\default.mdf) is built from this script; pjtConvert Newdb copies and attaches it.
-- Tables, keys and columns as the data layer (032 query classes), 009, 010, 011, 001 and 033 read and write them.
-- Column types follow the naming of the schema: *_UUID uniqueidentifier, gmt_* datetime, *_site varchar(32),
-- *_id/*_code int, data_value by table (num float, chr nvarchar, blobs image).

CREATE TABLE [dbo].[aa_asset] (
    [asset_UUID] uniqueidentifier NULL,
    [asset_org_site] varchar(32) NULL,
    [data_value] image NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[aa_belmemex_global] (
    [belmemex_g_aa_id] int NULL,
    [belmemex_as_type_id] int NULL,
    [by_agent_uuid] uniqueidentifier NULL,
    [rstat_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[aa_belmemex_global_mloc] (
    [belmemex_mloc_id] int NULL,
    [severity_rank_id] int NULL,
    [calc_type_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [belmemex_g_aa_id] int NULL,
    [value] nvarchar(255) NULL,
    [lc_color_code] varchar(32) NULL,
    [additional_belmemex_mloc_id] nvarchar(255) NULL,
    [rstat_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[aa_user_global] (
    [user_g_aa_id] int NULL,
    [belmemex_as_type_id] int NULL,
    [by_agent_uuid] uniqueidentifier NULL,
    [tmp_name] nvarchar(255) NULL,
    [data_value] image NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [by_agent_site] varchar(32) NULL,
    [tmp_id] int NULL,
    [user_defined] bit NULL,
    [date_created] datetime NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[agent] (
    [agent_uuid] uniqueidentifier NOT NULL,
    [name] nvarchar(255) NULL,
    [agent_db_site] varchar(32) NULL,
    [agent_db_id] int NULL,
    [agent_type_code] int NULL,
    [org_agent_site] varchar(32) NULL,
    [lc_status] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [agent_id] int NULL,
    [lc_IsPending] int NULL,
    CONSTRAINT [PK_agent] PRIMARY KEY CLUSTERED ([agent_uuid])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[agent_group] (
    [agent_group_id] int NOT NULL,
    [belmemex_agent_group_type_id] int NULL,
    [site_code] varchar(32) NULL,
    [name] nvarchar(100) NULL,
    [group_description] nvarchar(255) NULL,
    [rights] nvarchar(max) NULL,
    CONSTRAINT [PK_agent_group] PRIMARY KEY CLUSTERED ([agent_group_id])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[agent_group_on_site] (
    [agent_group_id] int NULL,
    [site_code] varchar(32) NULL,
    [agent_group_name] nvarchar(100) NULL,
    [group_description] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[agent_info] (
    [agent_uuid] uniqueidentifier NOT NULL,
    [agent_site] varchar(32) NULL,
    [session] nvarchar(255) NULL,
    [gmt_lease] datetime NULL,
    [logon_mode] int NULL,
    [gmt_profile_expire] datetime NULL,
    [token] nvarchar(255) NULL,
    [instance] nvarchar(255) NOT NULL,
    [site_code] varchar(32) NULL,
    [gmt_logon] datetime NULL,
    [gmt_seat_expire] datetime NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    CONSTRAINT [PK_agent_info] PRIMARY KEY CLUSTERED ([agent_uuid], [instance])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[agent_on_group] (
    [agent_group_id] int NULL,
    [agent_uuid] uniqueidentifier NULL,
    [org_agent_site] varchar(32) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[agent_on_site] (
    [agent_uuid] uniqueidentifier NOT NULL,
    [site_code] varchar(32) NOT NULL,
    [org_agent_site] varchar(32) NULL,
    [lc_status] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    CONSTRAINT [PK_agent_on_site] PRIMARY KEY CLUSTERED ([agent_uuid], [site_code])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[agent_profile] (
    [agent_uuid] uniqueidentifier NOT NULL,
    [org_agent_site] varchar(32) NULL,
    [data_value] image NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    CONSTRAINT [PK_agent_profile] PRIMARY KEY CLUSTERED ([agent_uuid])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[agent_role] (
    [ag_role_type_code] int NULL,
    [agent_uuid] uniqueidentifier NOT NULL,
    [ag_role_db_site] varchar(32) NULL,
    [ag_role_db_id] int NULL,
    [org_agent_site] varchar(32) NULL,
    [name] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    CONSTRAINT [PK_agent_role] PRIMARY KEY CLUSTERED ([agent_uuid])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[agent_role_type] (
    [ag_role_type_code] int NULL,
    [ag_role_db_site] varchar(32) NULL,
    [ag_role_db_id] int NULL,
    [name] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[agent_type] (
    [agent_db_site] varchar(32) NULL,
    [agent_db_id] int NULL,
    [agent_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[alarm_type] (
    [al_db_site] varchar(32) NULL,
    [al_db_id] int NULL,
    [al_type_code] int NULL,
    [al_severity_rank] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[as_chr_dat_type] (
    [ac_db_site] varchar(32) NULL,
    [ac_db_id] int NULL,
    [ac_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[as_msg_on_sg] (
    [segment_uuid] uniqueidentifier NULL,
    [msg_UUID] uniqueidentifier NULL,
    [asset_UUID] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[as_num_dat_type] (
    [an_db_id] int NULL,
    [an_db_site] varchar(32) NULL,
    [an_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[as_on_as_schedule_config] (
    [gmt_assigned] datetime NULL,
    [asset_UUID] uniqueidentifier NULL,
    [gmt_start] datetime NULL,
    [gmt_end] datetime NULL,
    [by_agent_uuid] uniqueidentifier NULL,
    [as_sched_config_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[as_readiness_type] (
    [asr_db_id] int NULL,
    [asr_db_site] varchar(32) NULL,
    [asr_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[as_sched_config_items_on_as_sched_config] (
    [gmt_next_scheduled] datetime NULL,
    [as_sched_config_id] int NULL,
    [as_sched_config_item_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[as_schedule] (
    [as_schedule_id] int IDENTITY(1,1) NOT NULL,
    [asset_UUID] uniqueidentifier NULL,
    [gmt_created] datetime NULL,
    [assigned_agent_uuid] uniqueidentifier NULL,
    [by_agent_uuid] uniqueidentifier NULL,
    [gmt_scheduled] datetime NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [msg_UUID] uniqueidentifier NULL,
    [asset_org_site] varchar(32) NULL,
    [scheduled_date] datetime NULL,
    [as_sched_config_id] int NULL,
    [agent_uuid] uniqueidentifier NULL,
    [schedule_detail] image NULL,
    [lc_default_message] image NULL,
    CONSTRAINT [PK_as_schedule] PRIMARY KEY CLUSTERED ([as_schedule_id])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[as_schedule_audit] (
    [as_schedule_id] int NULL,
    [asset_org_site] varchar(32) NULL,
    [gmt_audit] datetime NULL,
    [as_sched_audit_db_site] varchar(32) NULL,
    [as_sched_audit_db_id] int NULL,
    [as_sched_audit_type_code] int NULL,
    [asset_UUID] uniqueidentifier NULL,
    [asset_id] int NULL,
    [msg_UUID] uniqueidentifier NULL,
    [by_agent_uuid] uniqueidentifier NULL,
    [by_agent_site] varchar(32) NULL,
    [ordering_seq] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[as_schedule_config] (
    [gmt_created] datetime NULL,
    [rstat_type_code] int NULL,
    [as_sched_config_id] int NULL,
    [by_agent_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[as_schedule_config_items] (
    [as_sched_config_item_id] int NULL,
    [schedule_detail] image NULL,
    [gmt_created] datetime NULL,
    [by_agent_uuid] uniqueidentifier NULL,
    [first_eu_db_site] varchar(32) NULL,
    [first_eu_db_id] int NULL,
    [first_eu_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[as_test_event_on_sg] (
    [asset_UUID] uniqueidentifier NULL,
    [test_type_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [gmt_event] datetime NULL,
    [segment_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[asset] (
    [UUID] uniqueidentifier NOT NULL,
    [as_type_code] int NULL,
    [as_db_site] varchar(32) NULL,
    [as_db_id] int NULL,
    [asset_org_site] varchar(32) NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [lc_health_level_id] int NULL,
    [rstat_type_code] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [lc_manu_date] datetime NULL,
    [lc_manu_id] int NULL,
    [lc_criticality] int NULL,
    [lc_active_session_id] int NULL DEFAULT 1,
    [lc_user_as_tag] nvarchar(255) NULL,
    [lc_aa_tmp_id] int NULL,
    [asr_db_id] int NULL,
    [asr_db_site] varchar(32) NULL,
    [asr_type_code] int NULL,
    [lc_severity_rank] nvarchar(255) NULL,
    [asset_uuid] uniqueidentifier NULL,
    [asset_id] int NULL,
    [lc_aa_local_as] nvarchar(255) NULL,
    [belmemex_mloc_id] int NULL,
    [data_value_gmt] datetime NULL,
    [ordering_seq] int NULL,
    [lc_mtap_id] int NULL,
    [lc_gmt_mtap_id_last_updated] datetime NULL,
    [lc_model_id] int NULL,
    [lc_circuit] nvarchar(255) NULL,
    [lc_location] nvarchar(255) NULL,
    [lc_gmt_last_health_level_chg] nvarchar(255) NULL,
    [model_number] nvarchar(255) NULL,
    [revision_number] nvarchar(255) NULL,
    [serial_number] nvarchar(255) NULL,
    [lc_gmt_receiving] datetime NULL,
    [lc_IsPending] int NULL,
    [lc_ts_tmp_id] int NULL,
    [lc_ts_local_as] nvarchar(255) NULL,
    [lc_test_loc_id] int NULL,
    [lc_model_created] int NULL,
    CONSTRAINT [PK_asset] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[asset_chr_data] (
    [UUID] uniqueidentifier NOT NULL,
    [ac_type_code] int NULL,
    [asset_UUID] uniqueidentifier NULL,
    [ac_db_site] varchar(32) NULL,
    [ac_db_id] int NULL,
    [eu_type_code] int NULL,
    [eu_db_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [asset_org_site] varchar(32) NULL,
    [rstat_type_code] int NULL,
    [data_value] nvarchar(max) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [lc_IsPending] int NULL,
    CONSTRAINT [PK_asset_chr_data] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[asset_event] (
    [uuid] uniqueidentifier NOT NULL,
    [asset_uuid] uniqueidentifier NULL,
    [event_type_uuid] uniqueidentifier NULL,
    [gmt_created] datetime NULL,
    CONSTRAINT [PK_asset_event] PRIMARY KEY CLUSTERED ([uuid])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[asset_health] (
    [asset_UUID] uniqueidentifier NULL,
    [health_level_UUID] uniqueidentifier NULL,
    [gmt_assessment] datetime NULL,
    [gmt_created] datetime NULL,
    [by_agent_site] varchar(32) NULL,
    [by_agent_uuid] uniqueidentifier NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[asset_model] (
    [asset_UUID] uniqueidentifier NULL,
    [model_id] int NULL,
    [model_db_site] varchar(32) NULL,
    [model_db_id] int NULL,
    [rstat_type_code] int NULL,
    [asset_org_site] varchar(32) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[asset_msgs] (
    [asset_UUID] uniqueidentifier NOT NULL,
    [msg_UUID] uniqueidentifier NOT NULL,
    [asset_org_site] varchar(32) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL,
    [UUID] uniqueidentifier NULL,
    CONSTRAINT [PK_asset_msgs] PRIMARY KEY CLUSTERED ([asset_UUID], [msg_UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[asset_num_data] (
    [UUID] uniqueidentifier NOT NULL,
    [asset_UUID] uniqueidentifier NULL,
    [an_type_code] int NULL,
    [an_db_site] varchar(32) NULL,
    [an_db_id] int NULL,
    [asset_org_site] varchar(32) NULL,
    [data_value] float NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [rstat_type_code] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [lc_IsPending] int NULL,
    CONSTRAINT [PK_asset_num_data] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[asset_on_segment] (
    [asset_UUID] uniqueidentifier NOT NULL,
    [segment_uuid] uniqueidentifier NOT NULL,
    [gmt_installed] datetime NOT NULL,
    [rstat_type_code] int NULL,
    [lc_session_id] int NULL DEFAULT 1,
    [asset_org_site] varchar(32) NULL,
    [lc_ordering_seq] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [lc_install_status_id] int NULL,
    [segment_site] varchar(32) NULL,
    [segment_id] int NULL,
    [gmt_removed] datetime NULL,
    [lc_status] int NULL,
    [installed_by_agent_site] varchar(32) NULL,
    [installed_by_agent_uuid] uniqueidentifier NULL,
    [uuid] uniqueidentifier NULL,
    [lc_IsPending] int NULL,
    [asset_id] int NULL,
    CONSTRAINT [PK_asset_on_segment] PRIMARY KEY CLUSTERED ([asset_UUID], [segment_uuid], [gmt_installed])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[asset_type] (
    [as_db_site] varchar(32) NULL,
    [as_db_id] int NULL,
    [as_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ave_synch_type] (
    [ave_sy_db_id] int NULL,
    [ave_sy_db_site] varchar(32) NULL,
    [ave_sy_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ave_weight_type] (
    [ave_wt_db_id] int NULL,
    [ave_wt_db_site] varchar(32) NULL,
    [ave_wt_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[average_type] (
    [ave_db_id] int NULL,
    [ave_db_site] varchar(32) NULL,
    [ave_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_agent] (
    [agent_uuid] uniqueidentifier NOT NULL,
    [logon] nvarchar(255) NULL,
    [rstat_type_code] int NULL,
    [first_name] nvarchar(255) NULL,
    [last_name] nvarchar(255) NULL,
    [wv_id] nvarchar(255) NULL,
    [alias] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [password] image NULL,
    [agent_creation_orig] nvarchar(255) NULL,
    [status] int NULL,
    [default_ag_role_db_site] varchar(32) NULL,
    [default_ag_role_db_id] int NULL,
    [default_ag_role_type_code] int NULL,
    [lc_IsPending] int NULL,
    [email] nvarchar(255) NULL,
    [title] nvarchar(255) NULL,
    [description] nvarchar(255) NULL,
    [data_value] image NULL,
    CONSTRAINT [PK_belmemex_agent] PRIMARY KEY CLUSTERED ([agent_uuid])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_calibration_values] (
    [tester_id] varchar(32) NOT NULL,
    [date_calibrated] datetime NOT NULL,
    [data_value] image NULL,
    [gmt_uploaded] datetime NULL DEFAULT (getutcdate()),
    CONSTRAINT [PK_belmemex_calibration_values] PRIMARY KEY CLUSTERED ([tester_id], [date_calibrated])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_logon_agent] (
    [agent_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_sg_model] (
    [sg_model_site] varchar(32) NULL,
    [sg_model_id] int NULL,
    [sg_db_site] varchar(32) NULL,
    [sg_db_id] int NULL,
    [sg_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_sg_network_model_connect] (
    [sg_model_site] varchar(32) NULL,
    [sg_model_id] int NULL,
    [ordering_seq] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_sp_raw_data] (
    [gmt_event] datetime NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [rstat_type_code] int NULL,
    [ordering_seq] int NULL,
    [x_eu_db_site] varchar(32) NULL,
    [x_eu_type_code] int NULL,
    [ave_sy_db_id] int NULL,
    [ave_sy_db_site] varchar(32) NULL,
    [ave_sy_type_code] int NULL,
    [ave_wt_db_id] int NULL,
    [ave_wt_db_site] varchar(32) NULL,
    [ave_wt_type_code] int NULL,
    [ave_db_id] int NULL,
    [ave_db_site] varchar(32) NULL,
    [ave_type_code] int NULL,
    [sp_str_db_id] int NULL,
    [sp_str_db_site] varchar(32) NULL,
    [sp_stream_id] int NULL,
    [win_db_id] int NULL,
    [win_db_site] varchar(32) NULL,
    [win_type_code] int NULL,
    [meas_loc_site] varchar(32) NULL,
    [meas_loc_UUID] uniqueidentifier NULL,
    [raw_data] image NULL,
    [off_units] int NULL,
    [max_units] int NULL,
    [number_of_samples] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_spa_peak] (
    [gmt_event] datetime NULL,
    [meas_loc_site] varchar(32) NULL,
    [meas_loc_UUID] uniqueidentifier NULL,
    [ordering_seq] int NULL,
    [meas_loc_id] int NULL,
    [alarm_db_site] varchar(32) NULL,
    [alarm_db_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [lc_display_ordering_seq] int NULL,
    [peak_freq] float NULL,
    [peak_level] float NULL,
    [rstat_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_test_event] (
    [asset_UUID] uniqueidentifier NOT NULL,
    [gmt_event] datetime NOT NULL,
    [test_type_id] int NOT NULL,
    [belmemex_as_sect_id] int NOT NULL,
    [asset_org_site] varchar(32) NULL,
    [belmemex_tech_class_id] int NULL,
    [measurement_source] int NULL,
    [session_id] int NULL,
    [baseline] bit NULL,
    [lc_test_status] int NULL,
    [gmt_last_updated] datetime NULL,
    [test_loc_item_id] int NULL,
    [agent_uuid] uniqueidentifier NULL,
    [eam_test_queue_type] nvarchar(255) NULL,
    [eac_agent_uuid] uniqueidentifier NULL,
    [lc_IsPending] int NULL,
    [raw_data_file_location] nvarchar(1024) NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [measurement_source_condition] nvarchar(255) NULL,
    [UUID] uniqueidentifier NULL,
    [org_agent_site] varchar(32) NULL,
    [eam_config_uuid] uniqueidentifier NULL,
    [rstat_type_code] int NULL,
    [mtap_id] nvarchar(255) NULL,
    [serial_number] nvarchar(255) NULL,
    [tester_id] nvarchar(255) NULL,
    CONSTRAINT [PK_belmemex_test_event] PRIMARY KEY CLUSTERED ([asset_UUID], [gmt_event], [test_type_id], [belmemex_as_sect_id])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_test_event_channel_test_setup] (
    [test_event_UUID] uniqueidentifier NULL,
    [gmt_event] datetime NULL,
    [asset_uuid] uniqueidentifier NULL,
    [belmemex_as_sect_id] int NULL,
    [test_type_id] int NULL,
    [data_value] image NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_test_event_chr_data] (
    [asset_uuid] uniqueidentifier NULL,
    [gmt_event] datetime NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_test_event_num_data] (
    [gmt_event] datetime NULL,
    [belmemex_as_sect_id] int NULL,
    [belmemex_mloc_id] int NULL,
    [test_type_id] int NULL,
    [asset_UUID] uniqueidentifier NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [data_value] float NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_test_loc_items] (
    [Test_Loc_ID] int NULL,
    [Test_Loc_Item_ID] int NULL,
    [Test_Loc_Type_ID] int NULL,
    [ordering_seq] int NULL,
    [name] nvarchar(255) NULL,
    [wv_point] nvarchar(255) NULL,
    [display] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_test_location] (
    [test_loc_id] int NULL,
    [belmemex_as_type_id] int NULL,
    [belmemex_tech_class_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [has_drive] int NULL,
    [excite_type] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[belmemex_watch_list] (
    [belmemex_agent_uuid] uniqueidentifier NULL,
    [name] nvarchar(255) NULL,
    [watch_list_id] int IDENTITY(1,1) NOT NULL,
    [site_code] varchar(32) NULL,
    [description] nvarchar(max) NULL,
    [is_shared] bit NULL,
    [data_value] varbinary(max) NULL,
    [gmt_created] datetime NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL,
    CONSTRAINT [PK_belmemex_watch_list] PRIMARY KEY CLUSTERED ([watch_list_id])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[channel] (
    [UUID] uniqueidentifier NOT NULL,
    [belmemex_as_type_id] int NULL,
    [multi_mode] nvarchar(255) NULL,
    [asset_assignment] nvarchar(255) NULL,
    CONSTRAINT [PK_channel] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[channel_items] (
    [belmemex_as_sect_id] int NULL,
    [channel_UUID] uniqueidentifier NULL,
    [ml_db_site] varchar(32) NULL,
    [ml_db_id] int NULL,
    [ml_type_code] int NULL,
    [slot] nvarchar(255) NULL,
    [application_type] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[channel_msgs] (
    [msg_UUID] uniqueidentifier NULL,
    [channel_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[channel_num_data] (
    [channel_UUID] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[channel_on_segment] (
    [segment_UUID] uniqueidentifier NULL,
    [channel_UUID] uniqueidentifier NULL,
    [asset_assignment] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[data_qual_type] (
    [dqual_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[data_source] (
    [asset_UUID] uniqueidentifier NULL,
    [ds_asset_site] varchar(32) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[data_source_type] (
    [ds_db_id] int NULL,
    [ds_db_site] varchar(32) NULL,
    [ds_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[db_info] (
    [version_id] int NOT NULL,
    [db_version] nvarchar(255) NULL,
    [data_value] image NULL,
    [acm_data_value] image NULL,
    [data_name] nvarchar(255) NULL,
    CONSTRAINT [PK_db_info] PRIMARY KEY CLUSTERED ([version_id])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[drive_on_asset] (
    [asset_UUID] uniqueidentifier NULL,
    [manufacturer] nvarchar(255) NULL,
    [model] nvarchar(255) NULL,
    [serial] nvarchar(255) NULL,
    [asset_identification] nvarchar(255) NULL,
    [stator_voltage] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [rstat_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[drive_on_segment] (
    [segment_UUID] uniqueidentifier NULL,
    [belmemex_as_type_id] int NULL,
    [manufacturer] nvarchar(255) NULL,
    [model] nvarchar(255) NULL,
    [serial] nvarchar(255) NULL,
    [asset_identification] nvarchar(255) NULL,
    [stator_voltage] nvarchar(255) NULL,
    [stator_current] nvarchar(255) NULL,
    [stator_horse_power] nvarchar(255) NULL,
    [vf_mode] nvarchar(255) NULL,
    [stator_min_frequency] nvarchar(255) NULL,
    [stator_max_frequency] nvarchar(255) NULL,
    [armature_voltage] nvarchar(255) NULL,
    [armature_current] nvarchar(255) NULL,
    [armature_kilowatts] nvarchar(255) NULL,
    [armature_horse_power] nvarchar(255) NULL,
    [field_voltage] nvarchar(255) NULL,
    [field_current] nvarchar(255) NULL,
    [field_reg_voltage] nvarchar(255) NULL,
    [field_reg_current] nvarchar(255) NULL,
    [field_reg_type] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_isPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eac] (
    [UUID] uniqueidentifier NOT NULL,
    [user_serial] nvarchar(255) NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [exe] nvarchar(255) NULL,
    [conn_info] nvarchar(255) NULL,
    [local_ip] nvarchar(255) NULL,
    [ip_filter] nvarchar(255) NULL,
    [enterprise_id] int NULL,
    [rstat_type_code] int NULL,
    CONSTRAINT [PK_eac] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eac_agent] (
    [eac_uuid] uniqueidentifier NULL,
    [agent_uuid] uniqueidentifier NULL,
    [user_tag_ident] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eac_ip_whitelist] (
    [eac_UUID] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eac_on_site] (
    [eac_UUID] uniqueidentifier NULL,
    [site_code] varchar(32) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eac_task_queue] (
    [gmt_request_time] datetime NULL,
    [task_uuid] uniqueidentifier NULL,
    [priority] nvarchar(255) NULL,
    [completed] nvarchar(255) NULL,
    [eam_uuid] uniqueidentifier NULL,
    [lc_IsPending] int NULL,
    [eam_action_type] nvarchar(255) NULL,
    [test_type_id] int NULL,
    [eac_UUID] uniqueidentifier NULL,
    [gmt_completed_time] datetime NULL,
    [test_event_uuid] uniqueidentifier NULL,
    [data_value] image NULL,
    [belmemex_as_sect_id] int NULL,
    [org_agent_site] varchar(32) NULL,
    [agent_id] int NULL,
    [agent_uuid] uniqueidentifier NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [requires_internet] int NULL,
    [segment_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eac_task_package] (
    [task_UUID] uniqueidentifier NULL,
    [test_event_uuid] uniqueidentifier NULL,
    [data_value] image NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eam] (
    [UUID] uniqueidentifier NOT NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [serial] nvarchar(255) NULL,
    [multi_mode] nvarchar(255) NULL,
    [user_serial] nvarchar(255) NULL,
    [conn_info] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL,
    [eam_status] int NULL DEFAULT 0,
    CONSTRAINT [PK_eam] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eam_configuration_history] (
    [uuid] uniqueidentifier NOT NULL,
    [eam_uuid] uniqueidentifier NULL,
    [segment_uuid] uniqueidentifier NULL,
    [gmt_last_updated] datetime NULL,
    [date_updated] datetime NULL,
    CONSTRAINT [PK_eam_configuration_history] PRIMARY KEY CLUSTERED ([uuid])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eam_history] (
    [eam_UUID] uniqueidentifier NULL,
    [event_date] datetime NULL,
    [action_type] int NULL,
    [data_value] image NULL,
    [org_agent_site] varchar(32) NULL,
    [agent_uuid] uniqueidentifier NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eam_on_eac] (
    [eam_UUID] uniqueidentifier NULL,
    [eac_uuid] uniqueidentifier NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eam_on_segment] (
    [segment_UUID] uniqueidentifier NULL,
    [eam_uuid] uniqueidentifier NULL,
    [segment_id] int NULL,
    [segment_site] varchar(32) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eam_schedule] (
    [sched_config_uuid] uniqueidentifier NULL,
    [gmt_creation_date] datetime NULL,
    [completed] nvarchar(255) NULL,
    [data_value] image NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eam_schedule_on_segment] (
    [sched_config_uuid] uniqueidentifier NULL,
    [segment_UUID] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eam_schedule_template] (
    [sched_config_template_UUID] uniqueidentifier NULL,
    [data_value] image NULL,
    [gmt_last_updated] datetime NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eam_surveillance_configuration] (
    [network_save_interval_in_hours] nvarchar(255) NULL,
    [gmt_start_date] datetime NULL,
    [gmt_end_date] datetime NULL,
    [last_network_gmt_save_time] nvarchar(255) NULL,
    [test_order] nvarchar(255) NULL,
    [sched_config_uuid] uniqueidentifier NULL,
    [eam_uuid] uniqueidentifier NULL,
    [test_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eam_test_queue] (
    [SCHED_CONFIG_UUID] uniqueidentifier NULL,
    [event_test_date] datetime NULL,
    [completed] nvarchar(255) NULL,
    [task_uuid] uniqueidentifier NULL,
    [eam_test_queue_type] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eng_unit_enum] (
    [eu_db_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[eng_unit_type] (
    [eu_db_site] varchar(32) NULL,
    [eu_type_code] int NULL,
    [eu_db_id] int NULL,
    [ru_type_code] int NULL,
    [name] nvarchar(255) NULL,
    [belmemex_eu_name_abbr] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[enterprise] (
    [enterprise_id] int NOT NULL,
    [ent_db_site] varchar(32) NULL,
    [ent_db_id] int NULL,
    [ent_type_code] int NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [name] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    CONSTRAINT [PK_enterprise] PRIMARY KEY CLUSTERED ([enterprise_id])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[event_history] (
    [entity_type] nvarchar(255) NULL,
    [entity_UUID] uniqueidentifier NULL,
    [event_type_uuid] uniqueidentifier NULL,
    [agent_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[event_message] (
    [uuid] uniqueidentifier NOT NULL,
    [gmt_event] datetime NULL,
    [segment_uuid] uniqueidentifier NULL,
    [eam_uuid] uniqueidentifier NULL,
    [event_type_UUID] uniqueidentifier NULL,
    [event_message_type_id] int NULL,
    [asset_uuid] uniqueidentifier NULL,
    [agent_uuid] uniqueidentifier NULL,
    [data_value] image NULL,
    CONSTRAINT [PK_event_message] PRIMARY KEY CLUSTERED ([uuid])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[faultzone_alerts] (
    [gmt_event] datetime NULL,
    [asset_uuid] uniqueidentifier NULL,
    [segment_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[health_level_type] (
    [health_lev_type_code] int NOT NULL,
    [lc_color_code] nvarchar(255) NULL,
    [belmemex_health_name] nvarchar(255) NULL,
    [name] nvarchar(255) NULL,
    [UUID] uniqueidentifier NULL,
    CONSTRAINT [PK_health_level_type] PRIMARY KEY CLUSTERED ([health_lev_type_code])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[manufacturer] (
    [lc_manu_id] int NULL,
    [rstat_type_code] int NULL,
    [manuid] nvarchar(255) NULL,
    [manuf_trade_name] nvarchar(255) NULL,
    [company_name] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[meas_event] (
    [meas_loc_UUID] uniqueidentifier NOT NULL,
    [gmt_event] datetime NOT NULL,
    [meas_loc_site] varchar(32) NULL,
    [meas_loc_id] int NULL,
    [segment_uuid] uniqueidentifier NULL,
    [asset_UUID] uniqueidentifier NULL,
    [ml_db_id] int NULL,
    [ml_db_site] varchar(32) NULL,
    [ml_type_code] int NULL,
    [dqual_type_code] int NULL,
    [ds_asset_site] varchar(32) NULL,
    [mc_db_id] int NULL,
    [mc_db_site] varchar(32) NULL,
    [mc_type_code] int NULL,
    [gmt_last_updated] datetime NULL,
    CONSTRAINT [PK_meas_event] PRIMARY KEY CLUSTERED ([meas_loc_UUID], [gmt_event])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[meas_loc_type] (
    [ml_db_id] int NULL,
    [ml_db_site] varchar(32) NULL,
    [ml_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[meas_location] (
    [UUID] uniqueidentifier NOT NULL,
    [lc_belmemex_mloc_id] int NULL,
    [meas_loc_site] varchar(32) NULL,
    [asset_UUID] uniqueidentifier NULL,
    [lc_belmemex_as_sect_id] int NULL,
    [ml_db_id] int NULL,
    [ml_db_site] varchar(32) NULL,
    [ml_type_code] int NULL,
    [asset_org_site] varchar(32) NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [segment_or_asset] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL,
    [meas_loc_id] int NULL,
    [ds_db_id] int NULL,
    [ds_db_site] varchar(32) NULL,
    [ds_type_code] int NULL,
    [int_eu_db_id] int NULL,
    [int_eu_db_site] varchar(32) NULL,
    [int_eu_type_code] int NULL,
    [mc_db_id] int NULL,
    [mc_db_site] varchar(32) NULL,
    [mc_type_code] int NULL,
    [ta_db_id] int NULL,
    [ta_db_site] varchar(32) NULL,
    [ta_type_code] int NULL,
    [tr_db_id] int NULL,
    [tr_db_site] varchar(32) NULL,
    [tr_type_code] int NULL,
    CONSTRAINT [PK_meas_location] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[messages] (
    [UUID] uniqueidentifier NOT NULL,
    [gmt_created] datetime NULL,
    [msg_type_id] int NULL,
    [agent_uuid] uniqueidentifier NULL,
    [msg_class_id] int NULL,
    [data_value] image NULL,
    [title] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL,
    [asset_UUID] uniqueidentifier NULL,
    [msg_chr_data] nvarchar(255) NULL,
    [org_agent_site] varchar(32) NULL,
    CONSTRAINT [PK_messages] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[mevent_num_data] (
    [meas_loc_site] varchar(32) NOT NULL,
    [meas_loc_UUID] uniqueidentifier NOT NULL,
    [gmt_event] datetime NOT NULL,
    [lc_status] int NULL,
    [data_value] float NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [meas_loc_id] int NULL,
    [lc_belmemex_tech_type_id] int NULL,
    [lc_belmemex_class_type_id] int NULL,
    [gmt_last_updated] datetime NULL,
    CONSTRAINT [PK_mevent_num_data] PRIMARY KEY CLUSTERED ([meas_loc_site], [meas_loc_UUID], [gmt_event])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[mloc_calc_type] (
    [mc_db_id] int NULL,
    [mc_db_site] varchar(32) NULL,
    [mc_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[mobile_fcm_tokens] (
    [FirebaseDeviceToken] nvarchar(255) NULL,
    [UserName] nvarchar(255) NULL,
    [lastNotification] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[mobile_push_info] (
    [agent_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[mobile_session_tokens] (
    [token] nvarchar(255) NULL,
    [user_name] nvarchar(255) NULL,
    [agent_uuid] uniqueidentifier NULL,
    [expiration_timestamp] datetime NULL,
    [created_at] datetime NULL,
    [updated_at] datetime NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[mobile_api_keys] (
    [apikey] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[model] (
    [model_id] int NULL,
    [model_db_site] varchar(32) NULL,
    [as_type_code] int NULL,
    [model_db_id] int NULL,
    [as_db_site] varchar(32) NULL,
    [as_db_id] int NULL,
    [lc_ts_tmp_id] int NULL,
    [rstat_type_code] int NULL,
    [segment_UUID] uniqueidentifier NULL,
    [def] nvarchar(255) NULL,
    [lc_aa_tmp_id] int NULL,
    [ico] nvarchar(255) NULL,
    [lc_model_id] int NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [lc_manu_id] int NULL,
    [lc_model_number] nvarchar(255) NULL,
    [lc_revision_number] nvarchar(255) NULL,
    [lc_by_agent_site] varchar(32) NULL,
    [lc_by_agent_uuid] uniqueidentifier NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [lc_ispending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[model_chr_data] (
    [ac_db_site] varchar(32) NULL,
    [ac_db_id] int NULL,
    [ac_type_code] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [model_db_site] varchar(32) NULL,
    [model_id] int NULL,
    [data_value] nvarchar(max) NULL,
    [model_db_id] int NULL,
    [rstat_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[model_num_data] (
    [an_db_id] int NULL,
    [an_db_site] varchar(32) NULL,
    [an_type_code] int NULL,
    [eu_db_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_type_code] int NULL,
    [rstat_type_code] int NULL,
    [model_db_site] varchar(32) NULL,
    [model_id] int NULL,
    [model_db_id] int NULL,
    [data_value] float NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[msg_blob_data] (
    [msg_UUID] uniqueidentifier NOT NULL,
    [data_value] image NULL,
    [msg_blob_data_id] int NULL,
    [name] nvarchar(255) NULL,
    [extension] nvarchar(50) NULL,
    [image_data] image NULL,
    [gmt_created] datetime NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL,
    CONSTRAINT [PK_msg_blob_data] PRIMARY KEY CLUSTERED ([msg_UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[msg_chr_data] (
    [UUID] uniqueidentifier NOT NULL,
    [belmemex_msg_nc_type_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [data_value] nvarchar(max) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL,
    [msg_UUID] uniqueidentifier NULL,
    CONSTRAINT [PK_msg_chr_data] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[msg_num_data] (
    [UUID] uniqueidentifier NOT NULL,
    [belmemex_msg_nc_type_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [data_value] float NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL,
    [msg_UUID] uniqueidentifier NULL,
    CONSTRAINT [PK_msg_num_data] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[parent_segments] (
    [child_segment_UUID] uniqueidentifier NULL,
    [segment_UUID] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[post_scaling_type] (
    [pst_sc_db_id] int NULL,
    [pst_sc_db_site] varchar(32) NULL,
    [pst_sc_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_asset_type_options] (
    [belmemex_as_type_id] int NULL,
    [drive] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_aa_meas_loc] (
    [belmemex_as_sect_id] int NULL,
    [belmemex_mloc_id] int NULL,
    [belmemex_mloc_type_id] int NULL,
    [min_value] float NULL,
    [max_value] float NULL,
    [decimal_point] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_aa_mloc_grp] (
    [belmemex_as_sect_id] int NULL,
    [belmemex_mloc_type_id] int NULL,
    [ordering_seq] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_agent_creation_type] (
    [agent_creation_orig] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_agent_group_type] (
    [belmemex_agent_group_type_id] int NULL,
    [agent_group_type_name] nvarchar(50) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_application_class] (
    [belmemex_app_class_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_application_type] (
    [belmemex_app_class_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_as_chr] (
    [ac_db_site] varchar(32) NULL,
    [ac_db_id] int NULL,
    [ac_type_code] int NULL,
    [belmemex_as_type_id] int NULL,
    [wv_name] nvarchar(255) NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_as_num] (
    [belmemex_as_type_id] int NULL,
    [wv_name] nvarchar(255) NULL,
    [an_db_site] varchar(32) NULL,
    [an_db_id] int NULL,
    [an_type_code] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_as_classifs_subtypes] (
    [belmemex_as_type_id] int NULL,
    [as_db_site] varchar(32) NULL,
    [as_db_id] int NULL,
    [as_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_as_nc_type] (
    [belmemex_as_nc_type_id] int NULL,
    [anc_type_code] int NULL,
    [anc_db_site] varchar(32) NULL,
    [anc_db_id] int NULL,
    [num_or_chr] nvarchar(255) NULL,
    [list_style] tinyint NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [Is_np_search] bit NULL,
    [belmemex_point_name] nvarchar(255) NULL,
    [min_value] float NULL,
    [max_value] float NULL,
    [decimal_point] int NULL,
    [belmemex_eu_name_abbr] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_as_sect_type] (
    [belmemex_as_sect_id] int NULL,
    [belmemex_as_type_id] int NULL,
    [ref_belmemex_as_sect_id] int NULL,
    [ref_belmemex_as_sect_name] nvarchar(255) NULL,
    [drive_enabled] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_asset_class] (
    [belmemex_as_class_id] int NULL,
    [belmemex_as_class_name] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_asset_faultzone_type] (
    [faultzone_id] int NULL,
    [belmemex_as_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_asset_np_chr_props] (
    [ac_type_code] int NULL,
    [ac_db_id] int NULL,
    [ac_db_site] varchar(32) NULL,
    [eu_type_code] int NULL,
    [eu_db_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [belmemex_as_type_id] int NULL,
    [group_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_asset_np_num_props] (
    [an_db_site] varchar(32) NULL,
    [an_db_id] int NULL,
    [an_type_code] int NULL,
    [belmemex_as_type_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [group_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_asset_group] (
    [group_id] int NULL,
    [belmemex_as_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_asset_type] (
    [as_type_code] int NULL,
    [as_db_site] varchar(32) NULL,
    [as_db_id] int NULL,
    [belmemex_as_type_id] int NULL,
    [belmemex_as_class_id] int NULL,
    [belmemex_as_type_name] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_channel_application_type] (
    [application_type] nvarchar(255) NULL,
    [slot_setup_type] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_channel_default_measurement_locations] (
    [slot_setup_type] nvarchar(255) NULL,
    [ml_db_site] varchar(32) NULL,
    [ml_db_id] int NULL,
    [ml_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_channel_global_num_data] (
    [belmemex_channel_mapping] nvarchar(255) NULL,
    [slot] nvarchar(255) NULL,
    [ts_nc_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_channel_mapping] (
    [belmemex_as_type_id] int NULL,
    [multi_mode] nvarchar(255) NULL,
    [belmemex_channel_mapping] nvarchar(255) NULL,
    [enable_mapping] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_channel_sect_test_type] (
    [test_type_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [belmemex_tech_class_id] int NULL,
    [display] nvarchar(255) NULL,
    [belmemex_tech_type_id] int NULL,
    [section_ordering_seq] int NULL,
    [test_ordering_seq] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_channel_ts_setup] (
    [ts_nc_id] int NULL,
    [channel_ts_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [test_type_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [ordering_seq] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_event_category_type] (
    [category_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_event_history_event_type] (
    [event_type_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_event_message_type] (
    [event_message_type_id] int NULL,
    [category_type_id] int NULL,
    [sub_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_event_sub_type] (
    [sub_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_event_type] (
    [UUID] uniqueidentifier NOT NULL,
    [event_type_name] nvarchar(255) NULL,
    CONSTRAINT [PK_ref_belmemex_event_type] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_faultzone] (
    [faultzone_id] int NULL,
    [faultzone_name] nvarchar(255) NULL,
    [zone_ordering_seq] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_faultzone_desc] (
    [faultzone_id] int NULL,
    [belmemex_as_type_id] int NULL,
    [description] nvarchar(max) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_faultzone_rec] (
    [faultzone_id] int NULL,
    [belmemex_as_type_id] int NULL,
    [severity_rank] nvarchar(255) NULL,
    [recommendation] nvarchar(max) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_groups] (
    [group_id] int NULL,
    [np_ordering_seq] int NULL,
    [group_name] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_grp_as_nc_type] (
    [belmemex_as_nc_type_id] int NULL,
    [group_id] int NULL,
    [as_db_site] varchar(32) NULL,
    [as_db_id] int NULL,
    [as_type_code] int NULL,
    [ordering_seq] int NULL,
    [np_sum_ordering_seq] int NULL,
    [belmemex_as_type_id] int NULL,
    [belmemex_np_ref_id] int NULL,
    [asset_UUID] uniqueidentifier NULL,
    [required] int NULL,
    [is_drive_enabled] int NULL,
    [enabled_state] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_grp_msg_nc_type] (
    [belmemex_msg_nc_type_id] int NULL,
    [msg_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_icon_blob_data] (
    [belmemex_icon_type] nvarchar(255) NULL,
    [belmemex_icon_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_icon_type] (
    [belmemex_icon_type] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_exception] (
    [belmemex_exc_id] int NULL,
    [display] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_meas_loc] (
    [belmemex_mloc_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [ml_type_code] int NULL,
    [belmemex_mloc_type_id] int NULL,
    [ml_db_site] varchar(32) NULL,
    [ml_db_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [belmemex_ml_name] nvarchar(255) NULL,
    [AlarmPrefix] nvarchar(255) NULL,
    [lc_belmemex_as_sect_id] int NULL,
    [decimal_point] int NULL DEFAULT 2
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_meas_loc_type] (
    [belmemex_mloc_type_id] int NULL,
    [belmemex_mloc_base_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_mim_as_type] (
    [belmemex_as_type_id] int NULL,
    [as_type_code] int NULL,
    [as_db_id] int NULL,
    [as_db_site] varchar(32) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_mloc_base_type] (
    [belmemex_mloc_base_type_id] int NULL,
    [belmemex_mloc_type_name] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_mloc_base_type_desc] (
    [belmemex_mloc_base_type_id] int NULL,
    [belmemex_as_type_id] int NULL,
    [description] nvarchar(max) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_msg_class] (
    [msg_class_id] int NULL,
    [description] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_msg_group] (
    [msg_type_id] int NULL,
    [msg_class_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_msg_nc_type] (
    [belmemex_msg_nc_type_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [num_or_chr] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_msg_type] (
    [msg_type_id] int NULL,
    [msg_type_name] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_msg_values] (
    [belmemex_msg_nc_type_id] int NULL,
    [data_value] nvarchar(255) NULL,
    [ordering_seq] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_np_values] (
    [np_value] nvarchar(255) NULL,
    [np_value_id] int NULL,
    [np_list_id] int NULL,
    [ordering_seq] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_pre_test_msgs] (
    [test_type_id] int NULL,
    [message] nvarchar(max) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_probes] (
    [probe_id] int NULL,
    [name] nvarchar(255) NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_rights_group] (
    [right_group_id] int NOT NULL,
    [name] nvarchar(100) NULL,
    CONSTRAINT [PK_ref_belmemex_rights_group] PRIMARY KEY CLUSTERED ([right_group_id])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_rights_id] (
    [right_id] int NOT NULL,
    [right_group_id] int NULL,
    [name] nvarchar(100) NULL,
    [description] nvarchar(255) NULL,
    [ordering_seq] int NULL,
    [isAllowed] int NULL,
    CONSTRAINT [PK_ref_belmemex_rights_id] PRIMARY KEY CLUSTERED ([right_id])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_schedule_audit_type] (
    [sched_audit_db_site] varchar(32) NULL,
    [sched_audit_db_id] int NULL,
    [sched_audit_type_code] int NULL,
    [name] nvarchar(255) NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [lc_isUsed] bit NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_scm_asset_config_defaults] (
    [belmemex_as_type_id] int NULL,
    [application_type] nvarchar(255) NULL,
    [belmemex_as_sect_id] int NULL,
    [slot] nvarchar(255) NULL,
    [has_drive] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_scm_config_defaults] (
    [multi_mode] nvarchar(255) NULL,
    [asset_assignment] nvarchar(255) NULL,
    [physical_channel_index] nvarchar(255) NULL,
    [application_type] nvarchar(255) NULL,
    [scm_physical_type] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_scm_corrections_setup] (
    [ts_nc_id] int NULL,
    [ts_list_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_search_group] (
    [search_group_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_search_param] (
    [search_group_id] int NULL,
    [belmemex_mloc_type_id] int NULL,
    [test_type_id] int NULL,
    [ordering_seq] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_sect_test_type] (
    [belmemex_tech_class_id] int NULL,
    [test_type_id] int NULL,
    [belmemex_as_sect_Id] int NULL,
    [test_ordering_seq] int NULL,
    [section_ordering_seq] int NULL,
    [meas_loc_UUID] uniqueidentifier NULL,
    [belmemex_as_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_section] (
    [ref_belmemex_as_sect_id] int NULL,
    [belmemex_as_sect_name] nvarchar(255) NULL,
    [drive_enabled] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_segment_class] (
    [belmemex_sg_class_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_segment_type] (
    [belmemex_sg_type_id] int NULL,
    [sg_db_site] varchar(32) NULL,
    [sg_db_id] int NULL,
    [sg_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_sg_install_asset_type] (
    [belmemex_sg_type_id] int NULL,
    [belmemex_sg_class_id] int NULL,
    [belmemex_as_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_sub_faultzone] (
    [sub_faultzone_id] int NULL,
    [sub_zone_name] nvarchar(255) NULL,
    [sub_zone_ordering_seq] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_tech_class] (
    [belmemex_tech_class_id] int NULL,
    [name] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_tech_mloc_range] (
    [belmemex_mloc_type_id] int NULL,
    [belmemex_mloc_ovr_id] int NULL,
    [belmemex_tech_class_id] int NULL,
    [belmemex_tech_type_id] int NULL,
    [ref_value] nvarchar(255) NULL,
    [ovr_value] nvarchar(255) NULL,
    [plot_value] nvarchar(255) NULL,
    [display] nvarchar(255) NULL,
    [display_color] nvarchar(255) NULL,
    [boundary] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_tech_type] (
    [belmemex_tech_class_id] int NULL,
    [belmemex_tech_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_test_event_chr_prop] (
    [belmemex_as_sect_id] int NULL,
    [belmemex_mloc_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_test_event_num_prop] (
    [belmemex_mloc_id] int NULL,
    [ordering_seq] int NULL,
    [belmemex_as_sect_id] int NULL,
    [test_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_test_loc_type] (
    [test_loc_type_id] int NULL,
    [test_loc_type_name] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_test_mloc] (
    [belmemex_mloc_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [test_type_id] int NULL,
    [ordering_seq] int NULL,
    [mim_tech_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_test_text] (
    [belmemex_test_text_id] int NULL,
    [display] nvarchar(255) NULL,
    [display_color] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_test_type] (
    [test_type_id] int NULL,
    [test_name] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_ts_list_values] (
    [ts_list_id] int NULL,
    [ts_list_value] nvarchar(255) NULL,
    [ordering_seq] int NULL,
    [ts_list_item_id] int NULL,
    [ts_caption] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_ts_nc_type] (
    [ts_nc_id] int NULL,
    [wv_ts_name] nvarchar(255) NULL,
    [ts_point_name] nvarchar(255) NULL,
    [ts_point_name_abbr] nvarchar(255) NULL,
    [rstat_type_code] int NULL,
    [belmemex_mloc_type_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_belmemex_ts_setup] (
    [ts_nc_id] int NULL,
    [test_type_id] int NULL,
    [ts_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [ts_list_id] int NULL,
    [ordering_seq] int NULL,
    [belmemex_as_type_id] int NULL,
    [decimal_point] int NULL,
    [min_value] float NULL,
    [max_value] float NULL,
    [list_style] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_faultzone_mloc_label] (
    [belmemex_mloc_type_id] int NULL,
    [display_label] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_faultzone_template] (
    [faultzone_id] int NULL,
    [sub_faultzone_id] int NULL,
    [belmemex_mloc_type_id] int NULL,
    [test_type_id] int NULL,
    [belmemex_as_type_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [belmemex_mloc_base_type_id] int NULL,
    [additional_belmemex_mloc_type_id] nvarchar(255) NULL,
    [test_ordering_seq] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_scm_configuration_type] (
    [scm_physical_type] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_scm_physical_type] (
    [scm_physical_type] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_scm_supported_application] (
    [application_type] nvarchar(255) NULL,
    [scm_physical_type] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_slot_type] (
    [slot_setup_type] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ref_unit_type] (
    [ru_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[scm] (
    [scm_serial_number] nvarchar(255) NULL,
    [slot] nvarchar(255) NULL,
    [scm_physical_type] nvarchar(255) NULL,
    [scm_model_name] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[scm_correction_info] (
    [scm_serial_number] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[scm_on_channel] (
    [scm_serial_number] nvarchar(255) NULL,
    [channel_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[scm_on_eam] (
    [scm_serial_number] nvarchar(255) NULL,
    [eam_UUID] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[segment] (
    [segment_UUID] uniqueidentifier NOT NULL,
    [sg_db_site] varchar(32) NULL,
    [sg_db_id] int NULL,
    [sg_type_code] int NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [rstat_type_code] int NULL,
    [name] nvarchar(255) NULL,
    [segment_group_yn] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [is_virtual] int NULL,
    [Segment_site] varchar(32) NULL,
    [Segment_id] int NULL,
    [has_drive] int NULL,
    [severity_rank] int NULL,
    [lc_IsPending] int NULL,
    CONSTRAINT [PK_segment] PRIMARY KEY CLUSTERED ([segment_UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[segment_child] (
    [segment_uuid] uniqueidentifier NOT NULL,
    [child_segment_uuid] uniqueidentifier NOT NULL,
    [rstat_type_code] int NULL,
    [ordering_seq] int NULL,
    [Segment_site] varchar(32) NULL,
    [Segment_id] int NULL,
    [child_sg_site] varchar(32) NULL,
    [child_sg_id] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [lc_top_sg] int NULL,
    [lc_ispending] int NULL,
    CONSTRAINT [PK_segment_child] PRIMARY KEY CLUSTERED ([segment_uuid], [child_segment_uuid])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[segment_chr_data] (
    [sc_db_id] int NULL,
    [sc_db_site] varchar(32) NULL,
    [sc_type_code] int NULL,
    [eu_db_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_type_code] int NULL,
    [segment_UUID] uniqueidentifier NULL,
    [rstat_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[segment_meas_location] (
    [segment_uuid] uniqueidentifier NULL,
    [ml_db_site] varchar(32) NULL,
    [ml_db_id] int NULL,
    [ml_type_code] int NULL,
    [lc_belmemex_as_sect_id] int NULL,
    [lc_belmemex_mloc_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[segment_msgs] (
    [msg_UUID] uniqueidentifier NULL,
    [segment_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[segment_num_data] (
    [sn_db_id] int NULL,
    [sn_db_site] varchar(32) NULL,
    [sn_type_code] int NULL,
    [eu_db_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_type_code] int NULL,
    [segment_UUID] uniqueidentifier NULL,
    [rstat_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[segment_on_site] (
    [site_code] varchar(32) NOT NULL,
    [segment_UUID] uniqueidentifier NOT NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_ispending] int NULL,
    CONSTRAINT [PK_segment_on_site] PRIMARY KEY CLUSTERED ([site_code], [segment_UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[segment_rt_configs] (
    [segment_UUID] uniqueidentifier NULL,
    [rstat_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[segment_type] (
    [sg_db_id] int NULL,
    [sg_db_site] varchar(32) NULL,
    [sg_type_code] int NULL,
    [name] nvarchar(255) NULL,
    [display] nvarchar(255) NULL,
    [UUID] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[severity_type] (
    [severity_rank] nvarchar(255) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[sg_chr_dat_type] (
    [sc_db_id] int NULL,
    [sc_db_site] varchar(32) NULL,
    [sc_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[sg_num_dat_type] (
    [sn_db_id] int NULL,
    [sn_db_site] varchar(32) NULL,
    [sn_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[sg_sched_config_items_on_sg_sched_config] (
    [gmt_next_scheduled] datetime NULL,
    [sg_sched_config_id] int NULL,
    [as_sched_config_item_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[sg_schedule] (
    [sg_schedule_id] int IDENTITY(1,1) NOT NULL,
    [segment_UUID] uniqueidentifier NULL,
    [gmt_created] datetime NULL,
    [gmt_scheduled] datetime NULL,
    [gmt_next_scheduled] datetime NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [by_agent_uuid] uniqueidentifier NULL,
    [assigned_agent_uuid] uniqueidentifier NULL,
    [msg_UUID] uniqueidentifier NULL,
    [schedule_detail] image NULL,
    CONSTRAINT [PK_sg_schedule] PRIMARY KEY CLUSTERED ([sg_schedule_id])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[sg_schedule_audit] (
    [msg_UUID] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[signal_proc_blk] (
    [sp_blk_db_id] int NULL,
    [sp_blk_db_site] varchar(32) NULL,
    [sp_block_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[site] (
    [site_code] varchar(32) NOT NULL,
    [rstat_type_code] int NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [UUID] uniqueidentifier NULL,
    [st_type_code] int NULL,
    [enterprise_id] int NULL,
    [site_id] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [lc_virtual_sg] nvarchar(255) NULL,
    [st_db_site] varchar(32) NULL,
    [st_db_id] int NULL,
    [name] nvarchar(255) NULL,
    [is_virtual] bit NULL,
    [template_yn] varchar(1) NULL,
    [lc_IsPending] int NULL,
    CONSTRAINT [PK_site] PRIMARY KEY CLUSTERED ([site_code])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[site_database] (
    [db_site] varchar(32) NOT NULL,
    [db_id] int NOT NULL,
    [user_tag_ident] nvarchar(255) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [name] nvarchar(255) NULL,
    [rstat_type_code] int NULL,
    [uuid] uniqueidentifier NULL,
    [lc_IsPending] int NULL,
    CONSTRAINT [PK_site_database] PRIMARY KEY CLUSTERED ([db_site], [db_id])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[site_event] (
    [uuid] uniqueidentifier NOT NULL,
    [site_uuid] uniqueidentifier NULL,
    [event_type_uuid] uniqueidentifier NULL,
    [gmt_created] datetime NULL,
    CONSTRAINT [PK_site_event] PRIMARY KEY CLUSTERED ([uuid])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[site_schedule] (
    [site_code] varchar(32) NOT NULL,
    [data_value] image NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    CONSTRAINT [PK_site_schedule] PRIMARY KEY CLUSTERED ([site_code])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[site_type] (
    [st_db_site] varchar(32) NOT NULL,
    [st_db_id] int NOT NULL,
    [st_type_code] int NOT NULL,
    [name] nvarchar(255) NULL,
    [mobile_yn] varchar(1) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    CONSTRAINT [PK_site_type] PRIMARY KEY CLUSTERED ([st_db_site], [st_db_id], [st_type_code])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[sp_blk_num_data] (
    [sp_blk_db_id] int NULL,
    [sp_blk_db_site] varchar(32) NULL,
    [sp_block_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[sp_fft_data] (
    [ave_sy_db_id] int NULL,
    [ave_sy_db_site] varchar(32) NULL,
    [ave_sy_type_code] int NULL,
    [ave_wt_db_id] int NULL,
    [ave_wt_db_site] varchar(32) NULL,
    [ave_wt_type_code] int NULL,
    [ave_db_id] int NULL,
    [ave_db_site] varchar(32) NULL,
    [ave_type_code] int NULL,
    [eu_db_id] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_type_code] int NULL,
    [pst_sc_db_id] int NULL,
    [pst_sc_db_site] varchar(32) NULL,
    [pst_sc_type_code] int NULL,
    [sp_str_db_id] int NULL,
    [sp_str_db_site] varchar(32) NULL,
    [sp_stream_id] int NULL,
    [win_db_id] int NULL,
    [win_db_site] varchar(32) NULL,
    [win_type_code] int NULL,
    [rstat_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[sp_stream] (
    [sp_str_db_id] int NULL,
    [sp_str_db_site] varchar(32) NULL,
    [sp_stream_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[sp_stream_block] (
    [sp_str_db_id] int NULL,
    [sp_str_db_site] varchar(32) NULL,
    [sp_stream_id] int NULL,
    [sp_blk_db_id] int NULL,
    [sp_blk_db_site] varchar(32) NULL,
    [sp_block_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[spa_alarm_reg] (
    [meas_loc_site] varchar(32) NULL,
    [meas_loc_UUID] uniqueidentifier NULL,
    [lc_display_ordering_seq] int NULL,
    [eu_db_site] varchar(32) NULL,
    [eu_db_id] int NULL,
    [eu_type_code] int NULL,
    [al_db_site] varchar(32) NULL,
    [al_db_id] int NULL,
    [al_type_code] int NULL,
    [lc_alert_db_site] varchar(32) NULL,
    [lc_alert_db_id] int NULL,
    [lc_alert_db_type_code] int NULL,
    [alarm_db_site] varchar(32) NULL,
    [alarm_db_id] int NULL,
    [ordering_seq] int NULL,
    [gmt_alarm_start] datetime NULL,
    [ml_db_site] varchar(32) NULL,
    [ml_db_id] int NULL,
    [ml_type_code] int NULL,
    [mc_db_site] varchar(32) NULL,
    [mc_db_id] int NULL,
    [mc_type_code] int NULL,
    [min_amplitude] float NULL,
    [pst_sc_db_site] varchar(32) NULL,
    [pst_sc_db_id] int NULL,
    [pst_sc_type_code] int NULL,
    [name] nvarchar(255) NULL,
    [freq_or_order] varchar(1) NULL,
    [min_in_hz_or_ord] float NULL,
    [max_in_hz_or_ord] float NULL,
    [max_amplitude] float NULL,
    [lc_alert_max_amplitude] float NULL,
    [rstat_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[time_series_data] (
    [gmt_event] datetime NULL,
    [asset_UUID] uniqueidentifier NULL,
    [segment_uuid] uniqueidentifier NULL,
    [asset_meas_loc_uuid] uniqueidentifier NULL,
    [belmemex_mloc_type_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [test_type_id] int NULL,
    [data_value] float NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[time_series_faultzone_alerts_upload_queue] (
    [gmt_event] datetime NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[time_series_prior_severity_rank] (
    [asset_uuid] uniqueidentifier NOT NULL,
    [severity_rank] int NULL,
    CONSTRAINT [PK_time_series_prior_severity_rank] PRIMARY KEY CLUSTERED ([asset_uuid])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[time_series_upload_queue] (
    [asset_UUID] uniqueidentifier NOT NULL,
    [gmt_event] datetime NOT NULL,
    [test_type_id] int NOT NULL,
    CONSTRAINT [PK_time_series_upload_queue] PRIMARY KEY CLUSTERED ([asset_UUID], [gmt_event], [test_type_id])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[tr_axis_dir_type] (
    [ta_db_id] int NULL,
    [ta_db_site] varchar(32) NULL,
    [ta_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[trans_type] (
    [tr_db_id] int NULL,
    [tr_db_site] varchar(32) NULL,
    [tr_type_code] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_asset_num_data] (
    [UUID] uniqueidentifier NOT NULL,
    [ts_id] int NULL,
    [asset_UUID] uniqueidentifier NULL,
    [data_value] float NULL,
    [asset_org_site] varchar(32) NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL,
    CONSTRAINT [PK_ts_asset_num_data] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_belmemex_channel_global_num_data] (
    [belmemex_channel_g_ts_id] int NULL,
    [channel_ts_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_belmemex_global] (
    [belmemex_g_ts_id] int NULL,
    [belmemex_as_type_id] int NULL,
    [by_agent_uuid] uniqueidentifier NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_belmemex_global_num_data] (
    [ts_id] int NULL,
    [asset_UUID] uniqueidentifier NULL,
    [belmemex_g_ts_id] int NULL,
    [data_value] float NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_channel_num_data] (
    [channel_UUID] uniqueidentifier NULL,
    [channel_ts_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_channel_test_location] (
    [channel_UUID] uniqueidentifier NULL,
    [belmemex_tech_class_id] int NULL,
    [belmemex_as_sect_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_probe] (
    [UUID] uniqueidentifier NOT NULL,
    [probe_id] int NULL,
    [asset_org_site] varchar(32) NULL,
    [test_type_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [belmemex_tech_class_id] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL,
    [asset_UUID] uniqueidentifier NULL,
    CONSTRAINT [PK_ts_probe] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_test_location] (
    [UUID] uniqueidentifier NOT NULL,
    [asset_UUID] uniqueidentifier NULL,
    [asset_org_site] varchar(32) NULL,
    [test_type_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [belmemex_tech_class_id] int NULL,
    [test_loc_item_id] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL,
    CONSTRAINT [PK_ts_test_location] PRIMARY KEY CLUSTERED ([UUID])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_user_global] (
    [user_g_ts_id] int NULL,
    [by_agent_uuid] uniqueidentifier NULL,
    [belmemex_asset_type] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_user_global_num_data] (
    [ts_id] int NULL,
    [user_g_ts_id] int NULL,
    [data_value] float NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_user_probe] (
    [probe_id] int NULL,
    [user_g_ts_id] int NULL,
    [test_type_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [belmemex_tech_class_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ts_user_test_location] (
    [user_g_ts_id] int NULL,
    [test_type_id] int NULL,
    [belmemex_as_sect_id] int NULL,
    [belmemex_tech_class_id] int NULL,
    [test_loc_item_id] int NULL,
    [rstat_type_code] int NULL,
    [lc_IsPending] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[tz_info] (
    [agent_uuid] uniqueidentifier NOT NULL,
    [data_value] image NULL,
    CONSTRAINT [PK_tz_info] PRIMARY KEY CLUSTERED ([agent_uuid])
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[user_faultzone_desc] (
    [user_g_aa_id] int NULL,
    [org_agent_site] varchar(32) NULL,
    [agent_uuid] uniqueidentifier NULL,
    [faultzone_id] int NULL,
    [description] nvarchar(max) NULL,
    [rstat_type_code] int NULL,
    [lc_ispending] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[user_faultzone_rec] (
    [user_g_aa_id] int NULL,
    [org_agent_site] varchar(32) NULL,
    [agent_uuid] uniqueidentifier NULL,
    [faultzone_id] int NULL,
    [severity_rank] nvarchar(255) NULL,
    [recommendation] nvarchar(max) NULL,
    [rstat_type_code] int NULL,
    [lc_ispending] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[user_mloc_base_type_desc] (
    [user_g_aa_id] int NULL,
    [org_agent_site] varchar(32) NULL,
    [agent_uuid] uniqueidentifier NULL,
    [belmemex_mloc_base_type_id] int NULL,
    [description] nvarchar(max) NULL,
    [rstat_type_code] int NULL,
    [lc_ispending] int NULL,
    [gmt_last_updated] datetime NULL,
    [last_upd_db_site] varchar(32) NULL,
    [last_upd_db_id] int NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[window_type] (
    [win_db_id] int NULL,
    [win_db_site] varchar(32) NULL,
    [win_type_code] int NULL
) ON [PRIMARY]
GO
-- Assets that hold at least one test event (clsDBAssetQrys: asset INNER JOIN View_BelmeMex_tested_asset).
CREATE VIEW [dbo].[View_BelmeMex_tested_asset]
AS
SELECT DISTINCT belmemex_test_event.asset_org_site, belmemex_test_event.asset_UUID
FROM belmemex_test_event
GO

-- clsDBScheduleQrys / PermissionsTester: the first statement fills #LastGMTAudit (the latest audit per
-- schedule and asset), the second reads it.
CREATE PROCEDURE [dbo].[sp_last_as_sched_audits]
    @as_latest_sched_audit varchar(8000),
    @as_latest_sched_audit_result varchar(8000)
AS
BEGIN
    SET NOCOUNT ON
    CREATE TABLE #LastGMTAudit (
        as_schedule_id int NULL,
        asset_org_site varchar(32) NULL,
        asset_UUID uniqueidentifier NULL,
        max_gmt_audit datetime NULL,
        site_code varchar(32) NULL
    )
    INSERT INTO #LastGMTAudit EXEC (@as_latest_sched_audit)
    EXEC (@as_latest_sched_audit_result)
    DROP TABLE #LastGMTAudit
END
GO

-- clsDBMsgQrys.q_belmemex_last_as_msg_list_by_asset: @asset fills #display (latest message per asset and
-- type), @latest_msgs (optional) fills #latest_msgs, @select_string reads them.
CREATE PROCEDURE [dbo].[sp_as_last_msgs]
    @asset varchar(8000),
    @latest_msgs varchar(8000),
    @select_string varchar(8000)
AS
BEGIN
    SET NOCOUNT ON
    CREATE TABLE #display (
        asset_org_site varchar(32) NULL,
        asset_UUID nvarchar(36) NULL,
        gmt_created datetime NULL,
        msg_type_id int NULL
    )
    CREATE TABLE #latest_msgs (
        asset_org_site varchar(32) NULL,
        asset_UUID uniqueidentifier NULL,
        gmt_created datetime NULL
    )
    INSERT INTO #display EXEC (@asset)
    IF LEN(ISNULL(@latest_msgs, '')) > 0
        INSERT INTO #latest_msgs EXEC (@latest_msgs)
    EXEC (@select_string)
    DROP TABLE #display
    DROP TABLE #latest_msgs
END
GO

-- clsDBTestQrys.q_... advanced motor search: each criterion is a SELECT of (asset_org_site, asset_UUID[, value])
-- that fills its temp table; @asset fills #display; @select_string joins them. An empty criterion leaves its
-- table empty.
CREATE PROCEDURE [dbo].[sp_adv_motor_search]
    @test_type varchar(8000),
    @as_type varchar(8000),
    @np_num varchar(8000),
    @KW varchar(8000),
    @HP varchar(8000),
    @Voltage varchar(8000),
    @FLA varchar(8000),
    @Speed varchar(8000),
    @np_chr nvarchar(4000),
    @asset nvarchar(4000),
    @num_data varchar(8000),
    @Severity varchar(8000),
    @test_date varchar(8000),
    @select_string varchar(8000)
AS
BEGIN
    SET NOCOUNT ON
    CREATE TABLE #display (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL, user_tag_ident nvarchar(255) NULL)
    CREATE TABLE #test_type_tmp (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL)
    CREATE TABLE #as_type_tmp (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL)
    CREATE TABLE #np_num_tmp (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL)
    CREATE TABLE #np_chr_tmp (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL)
    CREATE TABLE #num_data_tmp (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL)
    CREATE TABLE #severity_tmp (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL)
    CREATE TABLE #test_date_tmp (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL)
    CREATE TABLE #KW (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL, KW float NULL)
    CREATE TABLE #HP (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL, HP float NULL)
    CREATE TABLE #Voltage (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL, Voltage float NULL)
    CREATE TABLE #FLA (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL, FLA float NULL)
    CREATE TABLE #Speed (asset_org_site varchar(32) NULL, asset_UUID uniqueidentifier NULL, Speed float NULL)
    IF LEN(ISNULL(@asset, '')) > 0 INSERT INTO #display EXEC (@asset)
    IF LEN(ISNULL(@test_type, '')) > 0 INSERT INTO #test_type_tmp EXEC (@test_type)
    IF LEN(ISNULL(@as_type, '')) > 0 INSERT INTO #as_type_tmp EXEC (@as_type)
    IF LEN(ISNULL(@np_num, '')) > 0 INSERT INTO #np_num_tmp EXEC (@np_num)
    IF LEN(ISNULL(@np_chr, '')) > 0 INSERT INTO #np_chr_tmp EXEC (@np_chr)
    IF LEN(ISNULL(@num_data, '')) > 0 INSERT INTO #num_data_tmp EXEC (@num_data)
    IF LEN(ISNULL(@Severity, '')) > 0 INSERT INTO #severity_tmp EXEC (@Severity)
    IF LEN(ISNULL(@test_date, '')) > 0 INSERT INTO #test_date_tmp EXEC (@test_date)
    IF LEN(ISNULL(@KW, '')) > 0 INSERT INTO #KW EXEC (@KW)
    IF LEN(ISNULL(@HP, '')) > 0 INSERT INTO #HP EXEC (@HP)
    IF LEN(ISNULL(@Voltage, '')) > 0 INSERT INTO #Voltage EXEC (@Voltage)
    IF LEN(ISNULL(@FLA, '')) > 0 INSERT INTO #FLA EXEC (@FLA)
    IF LEN(ISNULL(@Speed, '')) > 0 INSERT INTO #Speed EXEC (@Speed)
    EXEC (@select_string)
END
GO

-- Reference rows the test setup reads (032 getTestSetupDatasetByAsset, the section and technology summary lists):
-- the induction motor (belmemex_as_type_id 1) with its stator, the MCE and EMax tests offered on it, the
-- test voltage of the polarization index test and the test location of each tech class; the asset lists
-- (032 query_as) also join its asset type and class and the health levels (005 site condition colours).
INSERT INTO [dbo].[ref_belmemex_tech_class] ([belmemex_tech_class_id], [name]) VALUES (1, 'MCE'), (2, 'EMAX')
INSERT INTO [dbo].[ref_belmemex_tech_type] ([belmemex_tech_class_id], [belmemex_tech_type_id]) VALUES (1, 1), (2, 2)
INSERT INTO [dbo].[ref_belmemex_section] ([ref_belmemex_as_sect_id], [belmemex_as_sect_name], [drive_enabled]) VALUES (1, 'Stator', 0)
INSERT INTO [dbo].[ref_belmemex_asset_type] ([as_type_code], [as_db_site], [as_db_id], [belmemex_as_type_id], [belmemex_as_class_id], [belmemex_as_type_name]) VALUES (1, 'BELMEMEX', 1, 1, 1, 'Induction Motor')
INSERT INTO [dbo].[asset_type] ([as_db_site], [as_db_id], [as_type_code]) VALUES ('BELMEMEX', 1, 1)
INSERT INTO [dbo].[ref_belmemex_asset_class] ([belmemex_as_class_id], [belmemex_as_class_name]) VALUES (1, 'Motor')
-- The segment types the add-folder and add-segment windows offer (005 getSegmentTypesList by type site): the folder type of
-- the reference site 000003F0066FD34F, db id 0 (what the site navigator takes for a folder), and the default segment type.
-- The induction motor's type options (getAssetTemplate's ref_asset_type_options: it is not an asset with a drive).
INSERT INTO [dbo].[ref_asset_type_options] ([belmemex_as_type_id], [drive]) VALUES (1, 0)
-- The manufacturer list the add-asset window offers (getAssetTemplate's manufacturer table; it selects the first).
INSERT INTO [dbo].[manufacturer] ([lc_manu_id], [rstat_type_code], [manuid], [manuf_trade_name], [company_name]) VALUES (0, 1, '0', 'Unknown', 'Unknown')
INSERT INTO [dbo].[segment_type] ([sg_db_site], [sg_db_id], [sg_type_code], [name]) VALUES ('000003F0066FD34F', 0, 1, 'Folder'), ('0000000000000000', 0, 0, 'Undetermined')
INSERT INTO [dbo].[health_level_type] ([health_lev_type_code], [lc_color_code], [belmemex_health_name], [name], [UUID]) VALUES (0, '255,255,255', 'Not Assigned', 'Not Assigned', '7A1D0C00-0000-4000-8000-000000000000'), (2, '255,0,0', 'Severe', 'Severe', '7A1D0C00-0000-4000-8000-000000000002'), (3, '255,128,0', 'Caution', 'Caution', '7A1D0C00-0000-4000-8000-000000000003'), (4, '255,255,0', 'Observe', 'Observe', '7A1D0C00-0000-4000-8000-000000000004'), (5, '0,128,0', 'Good', 'Good', '7A1D0C00-0000-4000-8000-000000000005')
INSERT INTO [dbo].[ref_belmemex_mim_as_type] ([belmemex_as_type_id], [as_type_code], [as_db_id], [as_db_site]) VALUES (1, 1, 1, 'BELMEMEX')
INSERT INTO [dbo].[ref_belmemex_as_sect_type] ([belmemex_as_sect_id], [belmemex_as_type_id], [ref_belmemex_as_sect_id], [ref_belmemex_as_sect_name], [drive_enabled]) VALUES (1, 1, 1, 'Stator', 0)
INSERT INTO [dbo].[ref_belmemex_test_type] ([test_type_id], [test_name]) VALUES (5, 'AC Standard'), (2, 'Polarization Index'), (4, 'RIC'), (9, 'Step Voltage'), (15, 'Demodulation'), (13, 'Power'), (16, 'EMAX Auto'), (11, 'Eccentricity')
INSERT INTO [dbo].[ref_belmemex_sect_test_type] ([belmemex_tech_class_id], [test_type_id], [belmemex_as_sect_Id], [test_ordering_seq], [section_ordering_seq], [belmemex_as_type_id]) VALUES (1, 5, 1, 1, 1, 1), (1, 2, 1, 2, 1, 1), (1, 4, 1, 3, 1, 1), (1, 9, 1, 4, 1, 1), (2, 15, 1, 1, 1, 1), (2, 13, 1, 2, 1, 1), (2, 16, 1, 3, 1, 1), (2, 11, 1, 4, 1, 1)
-- The wound-rotor motor (type 3, as the WinVis conversion types its motor type 3): its stator section and MCE test, the
-- test locations the conversion writes for it.
INSERT INTO [dbo].[ref_belmemex_as_sect_type] ([belmemex_as_sect_id], [belmemex_as_type_id], [ref_belmemex_as_sect_id], [ref_belmemex_as_sect_name], [drive_enabled]) VALUES (6, 3, 1, 'Stator', 0)
INSERT INTO [dbo].[ref_belmemex_sect_test_type] ([belmemex_tech_class_id], [test_type_id], [belmemex_as_sect_Id], [test_ordering_seq], [section_ordering_seq], [belmemex_as_type_id]) VALUES (1, 5, 6, 1, 1, 3)
-- Its asset type row (the conversion writes its motors as type code 3) and the carrier frequency of its power test's
-- set-up (WinVis DefCarrierFreq, set-up item 19 of test type 13 on section 6, ts 31), which the conversion fills.
INSERT INTO [dbo].[ref_belmemex_asset_type] ([as_type_code], [as_db_site], [as_db_id], [belmemex_as_type_id], [belmemex_as_class_id], [belmemex_as_type_name]) VALUES (3, 'BELMEMEX', 1, 3, 1, 'Wound Rotor Motor')
INSERT INTO [dbo].[asset_type] ([as_db_site], [as_db_id], [as_type_code]) VALUES ('BELMEMEX', 1, 3)
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (19, 13, 31, 6, 'BELMEMEX', 1, 1, 19, 1, 3, 0, 50, 60)
INSERT INTO [dbo].[eng_unit_type] ([eu_db_site], [eu_type_code], [eu_db_id], [ru_type_code], [name]) VALUES ('BELMEMEX', 1, 1, 1, '')
INSERT INTO [dbo].[ref_belmemex_ts_nc_type] ([ts_nc_id], [wv_ts_name], [ts_point_name], [ts_point_name_abbr], [rstat_type_code]) VALUES (15, 'Voltage', 'Voltage', 'V', 1)
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (15, 2, 1, 1, 'BELMEMEX', 1, 1, 15, 1, 1, 0, 500, 1000)
INSERT INTO [dbo].[ref_belmemex_ts_list_values] ([ts_list_id], [ts_list_value], [ordering_seq], [ts_list_item_id], [ts_caption]) VALUES (15, '500', 1, 1, '500'), (15, '1000', 2, 2, '1000')
INSERT INTO [dbo].[ref_belmemex_ts_nc_type] ([ts_nc_id], [wv_ts_name], [ts_point_name], [ts_point_name_abbr], [rstat_type_code]) VALUES (19, 'Carrier Frequency', 'Carrier Frequency', 'Hz', 1), (1, 'Current Transformer', 'Current Transformer', 'CT', 1), (7, 'Potential Transformer', 'Potential Transformer', 'PT', 1), (8, 'Phase Configuration', 'Phase Configuration', 'PC', 1), (9, 'Phase Rotation', 'Phase Rotation', 'PR', 1), (21, 'Phase Angle', 'Phase Angle', 'PA', 1), (12, 'Missing Currents', 'Missing Currents', 'MC', 1)
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (19, 16, 2, 1, 'BELMEMEX', 1, 1, 19, 1, 1, 0, 50, 60), (1, 16, 3, 1, 'BELMEMEX', 1, 1, 1, 2, 1, 0, 1, 10000), (7, 16, 4, 1, 'BELMEMEX', 1, 1, 7, 3, 1, 0, 1, 10000), (8, 16, 5, 1, 'BELMEMEX', 1, 1, 8, 4, 1, 0, 0, 1), (9, 16, 6, 1, 'BELMEMEX', 1, 1, 9, 5, 1, 0, 0, 1), (21, 16, 7, 1, 'BELMEMEX', 1, 1, 21, 6, 1, 0, 0, 1), (12, 16, 8, 1, 'BELMEMEX', 1, 1, 12, 7, 1, 0, 0, 3), (19, 13, 9, 1, 'BELMEMEX', 1, 1, 19, 1, 1, 0, 50, 60), (1, 13, 10, 1, 'BELMEMEX', 1, 1, 1, 2, 1, 0, 1, 10000), (7, 13, 11, 1, 'BELMEMEX', 1, 1, 7, 3, 1, 0, 1, 10000), (8, 13, 12, 1, 'BELMEMEX', 1, 1, 8, 4, 1, 0, 0, 1), (9, 13, 13, 1, 'BELMEMEX', 1, 1, 9, 5, 1, 0, 0, 1), (21, 13, 14, 1, 'BELMEMEX', 1, 1, 21, 6, 1, 0, 0, 1), (12, 13, 15, 1, 'BELMEMEX', 1, 1, 12, 7, 1, 0, 0, 3), (19, 11, 16, 1, 'BELMEMEX', 1, 1, 19, 1, 1, 0, 50, 60), (1, 11, 17, 1, 'BELMEMEX', 1, 1, 1, 2, 1, 0, 1, 10000), (19, 15, 18, 1, 'BELMEMEX', 1, 1, 19, 1, 1, 0, 50, 60), (1, 15, 19, 1, 'BELMEMEX', 1, 1, 1, 2, 1, 0, 1, 10000)
INSERT INTO [dbo].[ref_belmemex_ts_list_values] ([ts_list_id], [ts_list_value], [ordering_seq], [ts_list_item_id], [ts_caption]) VALUES (19, '50', 1, 3, '50'), (19, '60', 2, 4, '60'), (1, '1', 1, 5, '1'), (7, '1', 1, 6, '1'), (8, '0', 1, 7, 'Phase to Ground'), (8, '1', 2, 8, 'Phase to Phase'), (9, '0', 1, 9, 'Clockwise'), (9, '1', 2, 10, 'Counter Clockwise'), (21, '0', 1, 11, '120 Degrees'), (21, '1', 2, 12, '0 Degrees'), (12, '0', 1, 13, 'None'), (12, '1', 2, 14, 'I1'), (12, '2', 3, 15, 'I2'), (12, '3', 4, 16, 'I3')
INSERT INTO [dbo].[ref_belmemex_test_type] ([test_type_id], [test_name]) VALUES (14, 'Rotor Evaluation'), (12, 'In-Rush'), (19, 'DC Power'), (20, 'DC Current')
INSERT INTO [dbo].[ref_belmemex_sect_test_type] ([belmemex_tech_class_id], [test_type_id], [belmemex_as_sect_Id], [test_ordering_seq], [section_ordering_seq], [belmemex_as_type_id]) VALUES (2, 14, 1, 5, 1, 1), (2, 12, 1, 6, 1, 1), (2, 19, 1, 7, 1, 1), (2, 20, 1, 8, 1, 1)
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (19, 14, 20, 1, 'BELMEMEX', 1, 1, 19, 1, 1, 0, 50, 60), (1, 14, 21, 1, 'BELMEMEX', 1, 1, 1, 2, 1, 0, 1, 10000), (19, 12, 22, 1, 'BELMEMEX', 1, 1, 19, 1, 1, 0, 50, 60), (1, 12, 23, 1, 'BELMEMEX', 1, 1, 1, 2, 1, 0, 1, 10000), (19, 19, 24, 1, 'BELMEMEX', 1, 1, 19, 1, 1, 0, 50, 60), (1, 19, 25, 1, 'BELMEMEX', 1, 1, 1, 2, 1, 0, 1, 10000), (7, 19, 28, 1, 'BELMEMEX', 1, 1, 7, 3, 1, 0, 1, 10000), (19, 20, 26, 1, 'BELMEMEX', 1, 1, 19, 1, 1, 0, 50, 60), (1, 20, 27, 1, 'BELMEMEX', 1, 1, 1, 2, 1, 0, 1, 10000)
-- The in-rush's capture length (set-up item 5, read by the test selection's capture length list): 15 s.
INSERT INTO [dbo].[ref_belmemex_ts_nc_type] ([ts_nc_id], [wv_ts_name], [ts_point_name], [ts_point_name_abbr], [rstat_type_code]) VALUES (5, 'Capture Length', 'Capture Length', 'CL', 1)
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (5, 12, 29, 1, 'BELMEMEX', 1, 1, 5, 3, 1, 0, 1, 15)
INSERT INTO [dbo].[ref_belmemex_ts_list_values] ([ts_list_id], [ts_list_value], [ordering_seq], [ts_list_item_id], [ts_caption]) VALUES (5, '15', 1, 17, '15')
-- The DC power's DC line frequency (set-up item 24 of test type 19, ts 30, list 50/60 Hz), which the simplified GUI's DC power set-up reads.
INSERT INTO [dbo].[ref_belmemex_ts_nc_type] ([ts_nc_id], [wv_ts_name], [ts_point_name], [ts_point_name_abbr], [rstat_type_code]) VALUES (24, 'DC Line Frequency', 'DC Line Frequency', 'Hz', 1)
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (24, 19, 30, 1, 'BELMEMEX', 1, 1, 24, 4, 1, 0, 50, 60)
INSERT INTO [dbo].[ref_belmemex_ts_list_values] ([ts_list_id], [ts_list_value], [ordering_seq], [ts_list_item_id], [ts_caption]) VALUES (24, '50', 1, 18, '50'), (24, '60', 2, 19, '60')
-- The DC current's DC line frequency (set-up item 24 of test type 20, ts 32), which the simplified GUI's DC current set-up reads.
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (24, 20, 32, 1, 'BELMEMEX', 1, 1, 24, 3, 1, 0, 50, 60)
-- The DC in-rush (test type 22) and the set-up items its simplified set-up reads (ts 33-39): DC line frequency, CT, trigger type, trigger factor, DC trigger channel, capture length, pre-trigger length.
INSERT INTO [dbo].[ref_belmemex_test_type] ([test_type_id], [test_name]) VALUES (22, 'DC In-Rush')
INSERT INTO [dbo].[ref_belmemex_sect_test_type] ([belmemex_tech_class_id], [test_type_id], [belmemex_as_sect_Id], [test_ordering_seq], [section_ordering_seq], [belmemex_as_type_id]) VALUES (2, 22, 1, 9, 1, 1)
-- The DC in-rush's values, saved by SaveInRushData as the in-rush's (type 12): its results, raw channel and set-up values.
INSERT INTO [dbo].[ref_belmemex_test_mloc] ([belmemex_mloc_id], [belmemex_as_sect_id], [test_type_id], [ordering_seq], [mim_tech_id]) VALUES (304, 1, 22, 1, 8), (305, 1, 22, 2, 8), (306, 1, 22, 3, 8), (23, 1, 22, 4, 1)
INSERT INTO [dbo].[ref_belmemex_test_event_num_prop] ([belmemex_mloc_id], [ordering_seq], [belmemex_as_sect_id], [test_type_id]) VALUES (58, 1, 1, 22), (45, 2, 1, 22), (10, 3, 1, 22), (11, 4, 1, 22), (94, 5, 1, 22), (162, 6, 1, 22), (163, 7, 1, 22), (302, 8, 1, 22), (91, 9, 1, 22), (93, 10, 1, 22), (303, 11, 1, 22)
-- The EMAX DC auto test (test type 18: 026 DCEmaxAutoTestSetup's AC_DC_AUTO, the set-up filters' test_type_id '18', Req\emaxComp.xml's testdcauto), on the DC motor's armature below.
INSERT INTO [dbo].[ref_belmemex_test_type] ([test_type_id], [test_name]) VALUES (18, 'EMAX DC Auto')
-- The DC motor's EMAX tests (026's DC set-ups default to its armature, section 4; 019 FormControlDef's auto-test start
-- screens are keyed by asset type and section, so the DC auto test, whose results DisplayTestResults opens in the DC power
-- (19) and DC current (20) windows, needs a section of its own): the DC auto test with the DC power and DC current it runs on
-- the armature, their set-up items and their values' measurement locations (those of the stator's DC tests, 40000 + its id).
INSERT INTO [dbo].[belmemex_test_location] ([test_loc_id], [belmemex_as_type_id], [belmemex_tech_class_id], [belmemex_as_sect_id], [has_drive], [excite_type]) VALUES (5, 4, 2, 4, 0, 0)
INSERT INTO [dbo].[belmemex_test_loc_items] ([Test_Loc_ID], [Test_Loc_Item_ID], [Test_Loc_Type_ID], [ordering_seq], [name], [display]) VALUES (5, 5, 0, -1, 'Motor Control Center', 1)
INSERT INTO [dbo].[ref_belmemex_sect_test_type] ([belmemex_tech_class_id], [test_type_id], [belmemex_as_sect_Id], [test_ordering_seq], [section_ordering_seq], [belmemex_as_type_id]) VALUES (2, 19, 4, 1, 1, 4), (2, 20, 4, 2, 1, 4), (2, 18, 4, 3, 1, 4)
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (19, 19, 51, 4, 'BELMEMEX', 1, 1, 19, 1, 4, 0, 50, 60), (1, 19, 52, 4, 'BELMEMEX', 1, 1, 1, 2, 4, 0, 1, 10000), (7, 19, 53, 4, 'BELMEMEX', 1, 1, 7, 3, 4, 0, 1, 10000), (24, 19, 54, 4, 'BELMEMEX', 1, 1, 24, 4, 4, 0, 50, 60), (19, 20, 55, 4, 'BELMEMEX', 1, 1, 19, 1, 4, 0, 50, 60), (1, 20, 56, 4, 'BELMEMEX', 1, 1, 1, 2, 4, 0, 1, 10000), (24, 20, 57, 4, 'BELMEMEX', 1, 1, 24, 3, 4, 0, 50, 60), (24, 18, 58, 4, 'BELMEMEX', 1, 1, 24, 1, 4, 0, 50, 60), (1, 18, 59, 4, 'BELMEMEX', 1, 1, 1, 2, 4, 0, 1, 10000), (7, 18, 60, 4, 'BELMEMEX', 1, 1, 7, 3, 4, 0, 1, 10000)
INSERT INTO [dbo].[ref_belmemex_meas_loc] ([belmemex_mloc_id], [belmemex_as_sect_id], [ml_type_code], [belmemex_mloc_type_id], [ml_db_site], [ml_db_id], [eu_db_site], [eu_db_id], [eu_type_code], [belmemex_ml_name]) VALUES (40002, 4, 2, 2, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PercentFullLoadAmp'), (40005, 4, 5, 5, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Slip'), (40006, 4, 6, 6, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentFundRMSavg_43'), (40008, 4, 8, 8, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNFundRMSavg_29'), (40009, 4, 9, 9, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLFundRMSavg_12'), (40010, 4, 10, 10, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CarrierFreq'), (40016, 4, 16, 16, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentFundRMS1_31'), (40017, 4, 17, 17, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTHD1_34'), (40018, 4, 18, 18, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentCrest1_33'), (40019, 4, 19, 19, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentFundRMSImbal_47'), (40020, 4, 20, 20, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentNeg_55'), (40021, 4, 21, 21, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentPos_54'), (40022, 4, 22, 22, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentZero_56'), (40023, 4, 23, 23, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw i1'), (40027, 4, 27, 27, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ApproxEfficiency_77'), (40030, 4, 30, 30, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'SpeedAmpA'), (40031, 4, 31, 31, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'FPFreq'), (40033, 4, 33, 33, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'HarmonicVoltageFactor_14'), (40036, 4, 36, 36, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MaxAmpFreq1'), (40040, 4, 40, 40, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpMutMag_Neg_99'), (40041, 4, 41, 41, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpMutMag_Pos_95'), (40042, 4, 42, 42, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpMutMag_Zero_91'), (40043, 4, 43, 43, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'HarmonicDeratingFactor_16'), (40044, 4, 44, 44, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltUnbalDeratFact_15'), (40045, 4, 45, 45, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'SampNum'), (40047, 4, 47, 47, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'OutputHP_78'), (40051, 4, 51, 51, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVA_Phase1_59'), (40052, 4, 52, 52, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVAR_Phase1_58'), (40053, 4, 53, 53, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KW_Phase1_57'), (40054, 4, 54, 54, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PF_Phase1_60'), (40057, 4, 57, 57, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTotRMS1'), (40058, 4, 58, 58, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'SampFreq'), (40059, 4, 59, 59, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpedenceImbalance_101'), (40060, 4, 60, 60, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpSelMag_Pos_93'), (40061, 4, 61, 61, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpSelMag_Zero_89'), (40062, 4, 62, 62, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpSelMag_Neg_97'), (40064, 4, 64, 64, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Speed'), (40067, 4, 67, 67, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVA_PhaseTotal_71'), (40068, 4, 68, 68, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVAR_PhaseTotal_70'), (40069, 4, 69, 69, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KW_PhaseTotal_69'), (40070, 4, 70, 70, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PF_PhaseAverage_72'), (40072, 4, 72, 72, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNNeg_52'), (40073, 4, 73, 73, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNPos_51'), (40074, 4, 74, 74, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNZero_53'), (40075, 4, 75, 75, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLNeg_49'), (40076, 4, 76, 76, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLPos_48'), (40077, 4, 77, 77, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLZero_50'), (40078, 4, 78, 78, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNCrest1_19'), (40079, 4, 79, 79, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNFundRMS1_17'), (40080, 4, 80, 80, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNTHD1_20'), (40081, 4, 81, 81, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNFundRMSImbal_30'), (40082, 4, 82, 82, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLFundRMSImbal_13'), (40084, 4, 84, 84, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw v1'), (40085, 4, 85, 85, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLCrest1_2'), (40086, 4, 86, 86, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLTHD1_3'), (40087, 4, 87, 87, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLFundRMS1_0'), (40091, 4, 91, 91, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ProbeSetting'), (40093, 4, 93, 93, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTransformer'), (40094, 4, 94, 94, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentScaleFactorA'), (40097, 4, 97, 97, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PotentialTransformer'), (40098, 4, 98, 98, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PhaseConfiguration'), (40099, 4, 99, 99, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PhaseAngle'), (40100, 4, 100, 100, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MissingCurrents'), (40101, 4, 101, 101, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PhaseRotationSeq'), (40102, 4, 102, 102, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltageScaleFactorA'), (40103, 4, 103, 103, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'WindowsFunction'), (40108, 4, 108, 108, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PercentFullLoadHP'), (40109, 4, 109, 109, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'EstimatedSpeed'), (40110, 4, 110, 110, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'EstimatedTorqueOutput_107'), (40111, 4, 111, 111, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'currentzero'), (40121, 4, 121, 121, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentFundRMS2_35'), (40122, 4, 122, 122, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentFundRMS3_39'), (40123, 4, 123, 123, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTHD2_38'), (40124, 4, 124, 124, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTHD3_42'), (40125, 4, 125, 125, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentCrest2_37'), (40126, 4, 126, 126, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentCrest3_41'), (40127, 4, 127, 127, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw i2'), (40128, 4, 128, 128, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw i3'), (40129, 4, 129, 129, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'SpeedAmpB'), (40130, 4, 130, 130, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'SpeedAmpC'), (40131, 4, 131, 131, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MaxAmpFreq2'), (40132, 4, 132, 132, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MaxAmpFreq3'), (40137, 4, 137, 137, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVA_Phase2_63'), (40138, 4, 138, 138, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVA_Phase3_67'), (40139, 4, 139, 139, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVAR_Phase2_62'), (40140, 4, 140, 140, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVAR_Phase3_66'), (40141, 4, 141, 141, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KW_Phase2_61'), (40142, 4, 142, 142, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KW_Phase3_65'), (40143, 4, 143, 143, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PF_Phase2_64'), (40144, 4, 144, 144, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PF_Phase3_68'), (40145, 4, 145, 145, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTotRMS2'), (40146, 4, 146, 146, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTotRMS3'), (40147, 4, 147, 147, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNCrest2_23'), (40148, 4, 148, 148, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNCrest3_27'), (40149, 4, 149, 149, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNFundRMS2_21'), (40150, 4, 150, 150, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNFundRMS3_25'), (40151, 4, 151, 151, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNTHD2_24'), (40152, 4, 152, 152, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNTHD3_28'), (40153, 4, 153, 153, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLCrest3_10'), (40154, 4, 154, 154, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLCrest2_6'), (40155, 4, 155, 155, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLFundRMS3_8'), (40156, 4, 156, 156, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLFundRMS2_4'), (40157, 4, 157, 157, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLTHD3_11'), (40158, 4, 158, 158, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLTHD2_7'), (40159, 4, 159, 159, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw v2'), (40160, 4, 160, 160, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw v3'), (40162, 4, 162, 162, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentScaleFactorB'), (40163, 4, 163, 163, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentScaleFactorC'), (40164, 4, 164, 164, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltageScaleFactorB'), (40165, 4, 165, 165, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltageScaleFactorC'), (40168, 4, 168, 168, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLTotRMS1_1'), (40169, 4, 169, 169, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTotRMS1_32'), (40170, 4, 170, 170, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTotRMS2_36'), (40171, 4, 171, 171, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'DifferentialCurrent'), (40174, 4, 174, 174, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Current_OffSet'), (40175, 4, 175, 175, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Voltage_OffSet'), (40200, 4, 200, 200, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTHD2_38'), (40201, 4, 201, 201, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTHD1_34'), (40205, 4, 205, 205, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNTHD1_20')
INSERT INTO [dbo].[ref_belmemex_test_mloc] ([belmemex_mloc_id], [belmemex_as_sect_id], [test_type_id], [ordering_seq], [mim_tech_id]) VALUES (40087, 4, 19, 1, 8), (40156, 4, 19, 2, 8), (40155, 4, 19, 3, 8), (40009, 4, 19, 4, 8), (40082, 4, 19, 5, 8), (40044, 4, 19, 6, 8), (40085, 4, 19, 7, 8), (40154, 4, 19, 8, 8), (40153, 4, 19, 9, 8), (40086, 4, 19, 10, 8), (40158, 4, 19, 11, 8), (40157, 4, 19, 12, 8), (40033, 4, 19, 13, 8), (40043, 4, 19, 14, 8), (40079, 4, 19, 15, 8), (40149, 4, 19, 16, 8), (40150, 4, 19, 17, 8), (40008, 4, 19, 18, 8), (40081, 4, 19, 19, 8), (40078, 4, 19, 20, 8), (40147, 4, 19, 21, 8), (40148, 4, 19, 22, 8), (40080, 4, 19, 23, 8), (40205, 4, 19, 24, 8), (40151, 4, 19, 25, 8), (40152, 4, 19, 26, 8), (40016, 4, 19, 27, 8), (40121, 4, 19, 28, 8), (40122, 4, 19, 29, 8), (40006, 4, 19, 30, 8), (40019, 4, 19, 31, 8), (40018, 4, 19, 32, 8), (40125, 4, 19, 33, 8), (40126, 4, 19, 34, 8), (40017, 4, 19, 35, 8), (40200, 4, 19, 36, 8), (40201, 4, 19, 37, 8), (40123, 4, 19, 38, 8), (40124, 4, 19, 39, 8), (40053, 4, 19, 40, 8), (40141, 4, 19, 41, 8), (40142, 4, 19, 42, 8), (40069, 4, 19, 43, 8), (40052, 4, 19, 44, 8), (40139, 4, 19, 45, 8), (40140, 4, 19, 46, 8), (40068, 4, 19, 47, 8), (40051, 4, 19, 48, 8), (40137, 4, 19, 49, 8), (40138, 4, 19, 50, 8), (40067, 4, 19, 51, 8), (40054, 4, 19, 52, 8), (40143, 4, 19, 53, 8), (40144, 4, 19, 54, 8), (40070, 4, 19, 55, 8), (40027, 4, 19, 56, 8), (40047, 4, 19, 57, 8), (40108, 4, 19, 58, 8), (40109, 4, 19, 59, 8), (40110, 4, 19, 60, 8), (40059, 4, 19, 61, 8), (40060, 4, 19, 62, 8), (40062, 4, 19, 63, 8), (40061, 4, 19, 64, 8), (40041, 4, 19, 65, 8), (40040, 4, 19, 66, 8), (40042, 4, 19, 67, 8), (40076, 4, 19, 68, 8), (40075, 4, 19, 69, 8), (40077, 4, 19, 70, 8), (40073, 4, 19, 71, 8), (40072, 4, 19, 72, 8), (40074, 4, 19, 73, 8), (40021, 4, 19, 74, 8), (40020, 4, 19, 75, 8), (40022, 4, 19, 76, 8), (40002, 4, 19, 77, 8), (40111, 4, 19, 78, 8), (40168, 4, 19, 79, 8), (40169, 4, 19, 80, 8), (40170, 4, 19, 81, 8), (40171, 4, 19, 82, 8), (40084, 4, 19, 83, 1), (40159, 4, 19, 84, 1), (40160, 4, 19, 85, 1), (40023, 4, 19, 86, 1), (40127, 4, 19, 87, 1), (40128, 4, 19, 88, 1), (40036, 4, 20, 1, 8), (40131, 4, 20, 2, 8), (40132, 4, 20, 3, 8), (40064, 4, 20, 4, 8), (40005, 4, 20, 5, 8), (40031, 4, 20, 6, 8), (40030, 4, 20, 7, 8), (40129, 4, 20, 8, 8), (40130, 4, 20, 9, 8), (40057, 4, 20, 10, 8), (40145, 4, 20, 11, 8), (40146, 4, 20, 12, 8), (40002, 4, 20, 13, 8), (40019, 4, 20, 14, 8), (40023, 4, 20, 15, 1), (40127, 4, 20, 16, 1), (40128, 4, 20, 17, 1)
INSERT INTO [dbo].[ref_belmemex_test_event_num_prop] ([belmemex_mloc_id], [ordering_seq], [belmemex_as_sect_id], [test_type_id]) VALUES (40097, 1, 4, 19), (40098, 2, 4, 19), (40099, 3, 4, 19), (40100, 4, 4, 19), (40102, 5, 4, 19), (40164, 6, 4, 19), (40165, 7, 4, 19), (40091, 8, 4, 19), (40093, 9, 4, 19), (40058, 10, 4, 19), (40045, 11, 4, 19), (40010, 12, 4, 19), (40101, 13, 4, 19), (40094, 14, 4, 19), (40162, 15, 4, 19), (40163, 16, 4, 19), (40175, 17, 4, 19), (40174, 18, 4, 19), (40058, 1, 4, 20), (40045, 2, 4, 20), (40010, 3, 4, 20), (40094, 4, 4, 20), (40162, 5, 4, 20), (40163, 6, 4, 20), (40093, 7, 4, 20), (40091, 8, 4, 20), (40103, 9, 4, 20), (40174, 10, 4, 20)
INSERT INTO [dbo].[ref_belmemex_ts_nc_type] ([ts_nc_id], [wv_ts_name], [ts_point_name], [ts_point_name_abbr], [rstat_type_code]) VALUES (2, 'Trigger Type', 'Trigger Type', 'TT', 1), (3, 'Trigger Factor', 'Trigger Factor', 'TF', 1), (23, 'DC Trigger Channel', 'DC Trigger Channel', 'TC', 1), (6, 'Pre-Trigger Length', 'Pre-Trigger Length', 'PL', 1)
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (24, 22, 33, 1, 'BELMEMEX', 1, 1, 24, 1, 1, 0, 50, 60), (1, 22, 34, 1, 'BELMEMEX', 1, 1, 1, 2, 1, 0, 1, 10000), (2, 22, 35, 1, 'BELMEMEX', 1, 1, 2, 3, 1, 0, 0, 1), (3, 22, 36, 1, 'BELMEMEX', 1, 1, 3, 4, 1, 0, 1, 10), (23, 22, 37, 1, 'BELMEMEX', 1, 1, 23, 5, 1, 0, 0, 1), (5, 22, 38, 1, 'BELMEMEX', 1, 1, 5, 6, 1, 0, 1, 15), (6, 22, 39, 1, 'BELMEMEX', 1, 1, 6, 7, 1, 0, 1, 10)
-- The DC in-rush's line frequency as the classic set-up panel reads it on the induction motor (set-up item 19, ts 50), as the DC power has it (ts 24) beside its DC line frequency.
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (19, 22, 50, 1, 'BELMEMEX', 1, 1, 19, 8, 1, 0, 50, 60)
INSERT INTO [dbo].[ref_belmemex_ts_list_values] ([ts_list_id], [ts_list_value], [ordering_seq], [ts_list_item_id], [ts_caption]) VALUES (2, '0', 1, 20, 'Manual'), (3, '1', 1, 21, '1'), (23, '0', 1, 22, 'I1'), (6, '1', 1, 23, '1')
INSERT INTO [dbo].[belmemex_test_location] ([test_loc_id], [belmemex_as_type_id], [belmemex_tech_class_id], [belmemex_as_sect_id], [has_drive], [excite_type]) VALUES (1, 1, 1, 1, 0, 0), (2, 1, 2, 1, 0, 0)
INSERT INTO [dbo].[belmemex_test_loc_items] ([Test_Loc_ID], [Test_Loc_Item_ID], [Test_Loc_Type_ID], [ordering_seq], [name], [display]) VALUES (1, 1, 0, -1, 'Motor Control Center', 1), (2, 2, 0, -1, 'Motor Control Center', 1)
-- Location 0: the EMAX tests save their events at it when their set-up has no test location (019 AutoTestCapture and AutoTest
-- GetSelectedTestLocation, EmaxInterface's tests), and the test history reads every event's location type (017 TestHistory
-- getTestHistoryTestEvents_local); hidden from the test-location selection (display 0).
INSERT INTO [dbo].[belmemex_test_loc_items] ([Test_Loc_ID], [Test_Loc_Item_ID], [Test_Loc_Type_ID], [ordering_seq], [name], [display]) VALUES (0, 0, 0, -1, 'Not Selected', 0)
-- The measurement locations of the EMAX power test (test type 13, motor section 1): the ids SavePowerData stores each
-- value under (belmemex_mloc_type_id, here also the location's id), its scalar results (mim_tech_id 8), raw channels (1)
-- and set-up values (test event number data).
INSERT INTO [dbo].[ref_unit_type] ([ru_type_code]) VALUES (1)
INSERT INTO [dbo].[ref_belmemex_meas_loc_type] ([belmemex_mloc_type_id], [belmemex_mloc_base_type_id]) VALUES (97, 97), (98, 98), (99, 99), (100, 100), (102, 102), (164, 164), (165, 165), (91, 91), (93, 93), (58, 58), (45, 45), (10, 10), (101, 101), (94, 94), (162, 162), (163, 163), (175, 175), (174, 174), (87, 87), (156, 156), (155, 155), (9, 9), (82, 82), (44, 44), (85, 85), (154, 154), (153, 153), (86, 86), (158, 158), (157, 157), (33, 33), (43, 43), (79, 79), (149, 149), (150, 150), (8, 8), (81, 81), (78, 78), (147, 147), (148, 148), (80, 80), (205, 205), (151, 151), (152, 152), (16, 16), (121, 121), (122, 122), (6, 6), (19, 19), (18, 18), (125, 125), (126, 126), (17, 17), (200, 200), (201, 201), (123, 123), (124, 124), (53, 53), (141, 141), (142, 142), (69, 69), (52, 52), (139, 139), (140, 140), (68, 68), (51, 51), (137, 137), (138, 138), (67, 67), (54, 54), (143, 143), (144, 144), (70, 70), (27, 27), (47, 47), (108, 108), (109, 109), (110, 110), (59, 59), (60, 60), (62, 62), (61, 61), (41, 41), (40, 40), (42, 42), (76, 76), (75, 75), (77, 77), (73, 73), (72, 72), (74, 74), (21, 21), (20, 20), (22, 22), (2, 2), (111, 111), (168, 168), (169, 169), (170, 170), (171, 171), (84, 84), (159, 159), (160, 160), (23, 23), (127, 127), (128, 128)
INSERT INTO [dbo].[ref_belmemex_mloc_base_type] ([belmemex_mloc_base_type_id], [belmemex_mloc_type_name]) VALUES (97, 'PotentialTransformer'), (98, 'PhaseConfiguration'), (99, 'PhaseAngle'), (100, 'MissingCurrents'), (102, 'VoltageScaleFactorA'), (164, 'VoltageScaleFactorB'), (165, 'VoltageScaleFactorC'), (91, 'ProbeSetting'), (93, 'CurrentTransformer'), (58, 'SampFreq'), (45, 'SampNum'), (10, 'CarrierFreq'), (101, 'PhaseRotationSeq'), (94, 'CurrentScaleFactorA'), (162, 'CurrentScaleFactorB'), (163, 'CurrentScaleFactorC'), (175, 'Voltage_OffSet'), (174, 'Current_OffSet'), (87, 'VoltLtLFundRMS1_0'), (156, 'VoltLtLFundRMS2_4'), (155, 'VoltLtLFundRMS3_8'), (9, 'VoltLtLFundRMSavg_12'), (82, 'VoltLtLFundRMSImbal_13'), (44, 'VoltUnbalDeratFact_15'), (85, 'VoltLtLCrest1_2'), (154, 'VoltLtLCrest2_6'), (153, 'VoltLtLCrest3_10'), (86, 'VoltLtLTHD1_3'), (158, 'VoltLtLTHD2_7'), (157, 'VoltLtLTHD3_11'), (33, 'HarmonicVoltageFactor_14'), (43, 'HarmonicDeratingFactor_16'), (79, 'VoltLtNFundRMS1_17'), (149, 'VoltLtNFundRMS2_21'), (150, 'VoltLtNFundRMS3_25'), (8, 'VoltLtNFundRMSavg_29'), (81, 'VoltLtNFundRMSImbal_30'), (78, 'VoltLtNCrest1_19'), (147, 'VoltLtNCrest2_23'), (148, 'VoltLtNCrest3_27'), (80, 'VoltLtNTHD1_20'), (205, 'VoltLtNTHD1_20'), (151, 'VoltLtNTHD2_24'), (152, 'VoltLtNTHD3_28'), (16, 'CurrentFundRMS1_31'), (121, 'CurrentFundRMS2_35'), (122, 'CurrentFundRMS3_39'), (6, 'CurrentFundRMSavg_43'), (19, 'CurrentFundRMSImbal_47'), (18, 'CurrentCrest1_33'), (125, 'CurrentCrest2_37'), (126, 'CurrentCrest3_41'), (17, 'CurrentTHD1_34'), (200, 'CurrentTHD2_38'), (201, 'CurrentTHD1_34'), (123, 'CurrentTHD2_38'), (124, 'CurrentTHD3_42'), (53, 'KW_Phase1_57'), (141, 'KW_Phase2_61'), (142, 'KW_Phase3_65'), (69, 'KW_PhaseTotal_69'), (52, 'KVAR_Phase1_58'), (139, 'KVAR_Phase2_62'), (140, 'KVAR_Phase3_66'), (68, 'KVAR_PhaseTotal_70'), (51, 'KVA_Phase1_59'), (137, 'KVA_Phase2_63'), (138, 'KVA_Phase3_67'), (67, 'KVA_PhaseTotal_71'), (54, 'PF_Phase1_60'), (143, 'PF_Phase2_64'), (144, 'PF_Phase3_68'), (70, 'PF_PhaseAverage_72'), (27, 'ApproxEfficiency_77'), (47, 'OutputHP_78'), (108, 'PercentFullLoadHP'), (109, 'EstimatedSpeed'), (110, 'EstimatedTorqueOutput_107'), (59, 'ImpedenceImbalance_101'), (60, 'ImpSelMag_Pos_93'), (62, 'ImpSelMag_Neg_97'), (61, 'ImpSelMag_Zero_89'), (41, 'ImpMutMag_Pos_95'), (40, 'ImpMutMag_Neg_99'), (42, 'ImpMutMag_Zero_91'), (76, 'VoltLtLPos_48'), (75, 'VoltLtLNeg_49'), (77, 'VoltLtLZero_50'), (73, 'VoltLtNPos_51'), (72, 'VoltLtNNeg_52'), (74, 'VoltLtNZero_53'), (21, 'CurrentPos_54'), (20, 'CurrentNeg_55'), (22, 'CurrentZero_56'), (2, 'PercentFullLoadAmp'), (111, 'currentzero'), (168, 'VoltLtLTotRMS1_1'), (169, 'CurrentTotRMS1_32'), (170, 'CurrentTotRMS2_36'), (171, 'DifferentialCurrent'), (84, 'raw v1'), (159, 'raw v2'), (160, 'raw v3'), (23, 'raw i1'), (127, 'raw i2'), (128, 'raw i3')
INSERT INTO [dbo].[meas_loc_type] ([ml_db_site], [ml_db_id], [ml_type_code]) VALUES ('BELMEMEX', 1, 97), ('BELMEMEX', 1, 98), ('BELMEMEX', 1, 99), ('BELMEMEX', 1, 100), ('BELMEMEX', 1, 102), ('BELMEMEX', 1, 164), ('BELMEMEX', 1, 165), ('BELMEMEX', 1, 91), ('BELMEMEX', 1, 93), ('BELMEMEX', 1, 58), ('BELMEMEX', 1, 45), ('BELMEMEX', 1, 10), ('BELMEMEX', 1, 101), ('BELMEMEX', 1, 94), ('BELMEMEX', 1, 162), ('BELMEMEX', 1, 163), ('BELMEMEX', 1, 175), ('BELMEMEX', 1, 174), ('BELMEMEX', 1, 87), ('BELMEMEX', 1, 156), ('BELMEMEX', 1, 155), ('BELMEMEX', 1, 9), ('BELMEMEX', 1, 82), ('BELMEMEX', 1, 44), ('BELMEMEX', 1, 85), ('BELMEMEX', 1, 154), ('BELMEMEX', 1, 153), ('BELMEMEX', 1, 86), ('BELMEMEX', 1, 158), ('BELMEMEX', 1, 157), ('BELMEMEX', 1, 33), ('BELMEMEX', 1, 43), ('BELMEMEX', 1, 79), ('BELMEMEX', 1, 149), ('BELMEMEX', 1, 150), ('BELMEMEX', 1, 8), ('BELMEMEX', 1, 81), ('BELMEMEX', 1, 78), ('BELMEMEX', 1, 147), ('BELMEMEX', 1, 148), ('BELMEMEX', 1, 80), ('BELMEMEX', 1, 205), ('BELMEMEX', 1, 151), ('BELMEMEX', 1, 152), ('BELMEMEX', 1, 16), ('BELMEMEX', 1, 121), ('BELMEMEX', 1, 122), ('BELMEMEX', 1, 6), ('BELMEMEX', 1, 19), ('BELMEMEX', 1, 18), ('BELMEMEX', 1, 125), ('BELMEMEX', 1, 126), ('BELMEMEX', 1, 17), ('BELMEMEX', 1, 200), ('BELMEMEX', 1, 201), ('BELMEMEX', 1, 123), ('BELMEMEX', 1, 124), ('BELMEMEX', 1, 53), ('BELMEMEX', 1, 141), ('BELMEMEX', 1, 142), ('BELMEMEX', 1, 69), ('BELMEMEX', 1, 52), ('BELMEMEX', 1, 139), ('BELMEMEX', 1, 140), ('BELMEMEX', 1, 68), ('BELMEMEX', 1, 51), ('BELMEMEX', 1, 137), ('BELMEMEX', 1, 138), ('BELMEMEX', 1, 67), ('BELMEMEX', 1, 54), ('BELMEMEX', 1, 143), ('BELMEMEX', 1, 144), ('BELMEMEX', 1, 70), ('BELMEMEX', 1, 27), ('BELMEMEX', 1, 47), ('BELMEMEX', 1, 108), ('BELMEMEX', 1, 109), ('BELMEMEX', 1, 110), ('BELMEMEX', 1, 59), ('BELMEMEX', 1, 60), ('BELMEMEX', 1, 62), ('BELMEMEX', 1, 61), ('BELMEMEX', 1, 41), ('BELMEMEX', 1, 40), ('BELMEMEX', 1, 42), ('BELMEMEX', 1, 76), ('BELMEMEX', 1, 75), ('BELMEMEX', 1, 77), ('BELMEMEX', 1, 73), ('BELMEMEX', 1, 72), ('BELMEMEX', 1, 74), ('BELMEMEX', 1, 21), ('BELMEMEX', 1, 20), ('BELMEMEX', 1, 22), ('BELMEMEX', 1, 2), ('BELMEMEX', 1, 111), ('BELMEMEX', 1, 168), ('BELMEMEX', 1, 169), ('BELMEMEX', 1, 170), ('BELMEMEX', 1, 171), ('BELMEMEX', 1, 84), ('BELMEMEX', 1, 159), ('BELMEMEX', 1, 160), ('BELMEMEX', 1, 23), ('BELMEMEX', 1, 127), ('BELMEMEX', 1, 128)
INSERT INTO [dbo].[ref_belmemex_meas_loc] ([belmemex_mloc_id], [belmemex_as_sect_id], [ml_type_code], [belmemex_mloc_type_id], [ml_db_site], [ml_db_id], [eu_db_site], [eu_db_id], [eu_type_code], [belmemex_ml_name]) VALUES (97, 1, 97, 97, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PotentialTransformer'), (98, 1, 98, 98, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PhaseConfiguration'), (99, 1, 99, 99, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PhaseAngle'), (100, 1, 100, 100, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MissingCurrents'), (102, 1, 102, 102, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltageScaleFactorA'), (164, 1, 164, 164, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltageScaleFactorB'), (165, 1, 165, 165, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltageScaleFactorC'), (91, 1, 91, 91, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ProbeSetting'), (93, 1, 93, 93, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTransformer'), (58, 1, 58, 58, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'SampFreq'), (45, 1, 45, 45, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'SampNum'), (10, 1, 10, 10, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CarrierFreq'), (101, 1, 101, 101, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PhaseRotationSeq'), (94, 1, 94, 94, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentScaleFactorA'), (162, 1, 162, 162, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentScaleFactorB'), (163, 1, 163, 163, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentScaleFactorC'), (175, 1, 175, 175, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Voltage_OffSet'), (174, 1, 174, 174, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Current_OffSet'), (87, 1, 87, 87, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLFundRMS1_0'), (156, 1, 156, 156, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLFundRMS2_4'), (155, 1, 155, 155, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLFundRMS3_8'), (9, 1, 9, 9, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLFundRMSavg_12'), (82, 1, 82, 82, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLFundRMSImbal_13'), (44, 1, 44, 44, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltUnbalDeratFact_15'), (85, 1, 85, 85, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLCrest1_2'), (154, 1, 154, 154, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLCrest2_6'), (153, 1, 153, 153, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLCrest3_10'), (86, 1, 86, 86, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLTHD1_3'), (158, 1, 158, 158, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLTHD2_7'), (157, 1, 157, 157, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLTHD3_11'), (33, 1, 33, 33, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'HarmonicVoltageFactor_14'), (43, 1, 43, 43, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'HarmonicDeratingFactor_16'), (79, 1, 79, 79, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNFundRMS1_17'), (149, 1, 149, 149, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNFundRMS2_21'), (150, 1, 150, 150, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNFundRMS3_25'), (8, 1, 8, 8, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNFundRMSavg_29'), (81, 1, 81, 81, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNFundRMSImbal_30'), (78, 1, 78, 78, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNCrest1_19'), (147, 1, 147, 147, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNCrest2_23'), (148, 1, 148, 148, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNCrest3_27'), (80, 1, 80, 80, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNTHD1_20'), (205, 1, 205, 205, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNTHD1_20'), (151, 1, 151, 151, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNTHD2_24'), (152, 1, 152, 152, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNTHD3_28'), (16, 1, 16, 16, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentFundRMS1_31'), (121, 1, 121, 121, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentFundRMS2_35'), (122, 1, 122, 122, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentFundRMS3_39'), (6, 1, 6, 6, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentFundRMSavg_43'), (19, 1, 19, 19, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentFundRMSImbal_47'), (18, 1, 18, 18, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentCrest1_33'), (125, 1, 125, 125, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentCrest2_37'), (126, 1, 126, 126, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentCrest3_41'), (17, 1, 17, 17, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTHD1_34'), (200, 1, 200, 200, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTHD2_38'), (201, 1, 201, 201, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTHD1_34'), (123, 1, 123, 123, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTHD2_38'), (124, 1, 124, 124, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTHD3_42'), (53, 1, 53, 53, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KW_Phase1_57'), (141, 1, 141, 141, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KW_Phase2_61'), (142, 1, 142, 142, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KW_Phase3_65'), (69, 1, 69, 69, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KW_PhaseTotal_69'), (52, 1, 52, 52, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVAR_Phase1_58'), (139, 1, 139, 139, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVAR_Phase2_62'), (140, 1, 140, 140, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVAR_Phase3_66'), (68, 1, 68, 68, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVAR_PhaseTotal_70'), (51, 1, 51, 51, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVA_Phase1_59'), (137, 1, 137, 137, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVA_Phase2_63'), (138, 1, 138, 138, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVA_Phase3_67'), (67, 1, 67, 67, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'KVA_PhaseTotal_71'), (54, 1, 54, 54, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PF_Phase1_60'), (143, 1, 143, 143, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PF_Phase2_64'), (144, 1, 144, 144, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PF_Phase3_68'), (70, 1, 70, 70, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PF_PhaseAverage_72'), (27, 1, 27, 27, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ApproxEfficiency_77'), (47, 1, 47, 47, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'OutputHP_78'), (108, 1, 108, 108, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PercentFullLoadHP'), (109, 1, 109, 109, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'EstimatedSpeed'), (110, 1, 110, 110, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'EstimatedTorqueOutput_107'), (59, 1, 59, 59, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpedenceImbalance_101'), (60, 1, 60, 60, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpSelMag_Pos_93'), (62, 1, 62, 62, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpSelMag_Neg_97'), (61, 1, 61, 61, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpSelMag_Zero_89'), (41, 1, 41, 41, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpMutMag_Pos_95'), (40, 1, 40, 40, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpMutMag_Neg_99'), (42, 1, 42, 42, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ImpMutMag_Zero_91'), (76, 1, 76, 76, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLPos_48'), (75, 1, 75, 75, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLNeg_49'), (77, 1, 77, 77, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLZero_50'), (73, 1, 73, 73, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNPos_51'), (72, 1, 72, 72, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNNeg_52'), (74, 1, 74, 74, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtNZero_53'), (21, 1, 21, 21, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentPos_54'), (20, 1, 20, 20, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentNeg_55'), (22, 1, 22, 22, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentZero_56'), (2, 1, 2, 2, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PercentFullLoadAmp'), (111, 1, 111, 111, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'currentzero'), (168, 1, 168, 168, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'VoltLtLTotRMS1_1'), (169, 1, 169, 169, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTotRMS1_32'), (170, 1, 170, 170, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTotRMS2_36'), (171, 1, 171, 171, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'DifferentialCurrent'), (84, 1, 84, 84, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw v1'), (159, 1, 159, 159, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw v2'), (160, 1, 160, 160, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw v3'), (23, 1, 23, 23, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw i1'), (127, 1, 127, 127, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw i2'), (128, 1, 128, 128, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'raw i3')
INSERT INTO [dbo].[ref_belmemex_test_mloc] ([belmemex_mloc_id], [belmemex_as_sect_id], [test_type_id], [ordering_seq], [mim_tech_id]) VALUES (87, 1, 13, 1, 8), (156, 1, 13, 2, 8), (155, 1, 13, 3, 8), (9, 1, 13, 4, 8), (82, 1, 13, 5, 8), (44, 1, 13, 6, 8), (85, 1, 13, 7, 8), (154, 1, 13, 8, 8), (153, 1, 13, 9, 8), (86, 1, 13, 10, 8), (158, 1, 13, 11, 8), (157, 1, 13, 12, 8), (33, 1, 13, 13, 8), (43, 1, 13, 14, 8), (79, 1, 13, 15, 8), (149, 1, 13, 16, 8), (150, 1, 13, 17, 8), (8, 1, 13, 18, 8), (81, 1, 13, 19, 8), (78, 1, 13, 20, 8), (147, 1, 13, 21, 8), (148, 1, 13, 22, 8), (80, 1, 13, 23, 8), (205, 1, 13, 24, 8), (151, 1, 13, 25, 8), (152, 1, 13, 26, 8), (16, 1, 13, 27, 8), (121, 1, 13, 28, 8), (122, 1, 13, 29, 8), (6, 1, 13, 30, 8), (19, 1, 13, 31, 8), (18, 1, 13, 32, 8), (125, 1, 13, 33, 8), (126, 1, 13, 34, 8), (17, 1, 13, 35, 8), (200, 1, 13, 36, 8), (201, 1, 13, 37, 8), (123, 1, 13, 38, 8), (124, 1, 13, 39, 8), (53, 1, 13, 40, 8), (141, 1, 13, 41, 8), (142, 1, 13, 42, 8), (69, 1, 13, 43, 8), (52, 1, 13, 44, 8), (139, 1, 13, 45, 8), (140, 1, 13, 46, 8), (68, 1, 13, 47, 8), (51, 1, 13, 48, 8), (137, 1, 13, 49, 8), (138, 1, 13, 50, 8), (67, 1, 13, 51, 8), (54, 1, 13, 52, 8), (143, 1, 13, 53, 8), (144, 1, 13, 54, 8), (70, 1, 13, 55, 8), (27, 1, 13, 56, 8), (47, 1, 13, 57, 8), (108, 1, 13, 58, 8), (109, 1, 13, 59, 8), (110, 1, 13, 60, 8), (59, 1, 13, 61, 8), (60, 1, 13, 62, 8), (62, 1, 13, 63, 8), (61, 1, 13, 64, 8), (41, 1, 13, 65, 8), (40, 1, 13, 66, 8), (42, 1, 13, 67, 8), (76, 1, 13, 68, 8), (75, 1, 13, 69, 8), (77, 1, 13, 70, 8), (73, 1, 13, 71, 8), (72, 1, 13, 72, 8), (74, 1, 13, 73, 8), (21, 1, 13, 74, 8), (20, 1, 13, 75, 8), (22, 1, 13, 76, 8), (2, 1, 13, 77, 8), (111, 1, 13, 78, 8), (168, 1, 13, 79, 8), (169, 1, 13, 80, 8), (170, 1, 13, 81, 8), (171, 1, 13, 82, 8), (84, 1, 13, 83, 1), (159, 1, 13, 84, 1), (160, 1, 13, 85, 1), (23, 1, 13, 86, 1), (127, 1, 13, 87, 1), (128, 1, 13, 88, 1)
INSERT INTO [dbo].[ref_belmemex_test_event_num_prop] ([belmemex_mloc_id], [ordering_seq], [belmemex_as_sect_id], [test_type_id]) VALUES (97, 1, 1, 13), (98, 2, 1, 13), (99, 3, 1, 13), (100, 4, 1, 13), (102, 5, 1, 13), (164, 6, 1, 13), (165, 7, 1, 13), (91, 8, 1, 13), (93, 9, 1, 13), (58, 10, 1, 13), (45, 11, 1, 13), (10, 12, 1, 13), (101, 13, 1, 13), (94, 14, 1, 13), (162, 15, 1, 13), (163, 16, 1, 13), (175, 17, 1, 13), (174, 18, 1, 13)
-- The measurement locations of the EMAX eccentricity test (test type 11, motor section 1), by the ids SaveEccentricityData
-- stores each value under and 042's DataElementNum reads them back by: its scalar results (mim_tech_id 8: speed, % FLA,
-- eccentricity frequency, the phases' peak frequencies and RMS currents, their imbalance, the four peaks), the three raw
-- currents (1) and its set-up values (test event number data: those of the power test and the window function and noise
-- level); the types not yet named above are named after the results they hold (ActiveTestData.clsEccentricity).
INSERT INTO [dbo].[ref_belmemex_meas_loc_type] ([belmemex_mloc_type_id], [belmemex_mloc_base_type_id]) VALUES (103, 103), (104, 104), (64, 64), (26, 26), (36, 36), (131, 131), (132, 132), (57, 57), (145, 145), (146, 146), (1, 1), (48, 48), (133, 133), (134, 134), (166, 166), (49, 49), (135, 135), (136, 136), (167, 167)
INSERT INTO [dbo].[ref_belmemex_mloc_base_type] ([belmemex_mloc_base_type_id], [belmemex_mloc_type_name]) VALUES (103, 'WindowsFunction'), (104, 'NoiseLevel'), (64, 'Speed'), (26, 'EccenFreq'), (36, 'MaxAmpFreq1'), (131, 'MaxAmpFreq2'), (132, 'MaxAmpFreq3'), (57, 'CurrentTotRMS1'), (145, 'CurrentTotRMS2'), (146, 'CurrentTotRMS3'), (1, 'CurrentTotRMSImbal'), (48, 'Peak1_NegThirdAmp'), (133, 'Peak2_NegFirstAmp'), (134, 'Peak3_PosFirstAmp'), (166, 'Peak4_PosThirdAmp'), (49, 'Peak1_NegThirdFreq'), (135, 'Peak2_NegFirstFreq'), (136, 'Peak3_PosFirstFreq'), (167, 'Peak4_PosThirdFreq')
INSERT INTO [dbo].[meas_loc_type] ([ml_db_site], [ml_db_id], [ml_type_code]) VALUES ('BELMEMEX', 1, 103), ('BELMEMEX', 1, 104), ('BELMEMEX', 1, 64), ('BELMEMEX', 1, 26), ('BELMEMEX', 1, 36), ('BELMEMEX', 1, 131), ('BELMEMEX', 1, 132), ('BELMEMEX', 1, 57), ('BELMEMEX', 1, 145), ('BELMEMEX', 1, 146), ('BELMEMEX', 1, 1), ('BELMEMEX', 1, 48), ('BELMEMEX', 1, 133), ('BELMEMEX', 1, 134), ('BELMEMEX', 1, 166), ('BELMEMEX', 1, 49), ('BELMEMEX', 1, 135), ('BELMEMEX', 1, 136), ('BELMEMEX', 1, 167)
INSERT INTO [dbo].[ref_belmemex_meas_loc] ([belmemex_mloc_id], [belmemex_as_sect_id], [ml_type_code], [belmemex_mloc_type_id], [ml_db_site], [ml_db_id], [eu_db_site], [eu_db_id], [eu_type_code], [belmemex_ml_name]) VALUES (103, 1, 103, 103, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'WindowsFunction'), (104, 1, 104, 104, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'NoiseLevel'), (64, 1, 64, 64, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Speed'), (26, 1, 26, 26, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'EccenFreq'), (36, 1, 36, 36, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MaxAmpFreq1'), (131, 1, 131, 131, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MaxAmpFreq2'), (132, 1, 132, 132, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MaxAmpFreq3'), (57, 1, 57, 57, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTotRMS1'), (145, 1, 145, 145, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTotRMS2'), (146, 1, 146, 146, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTotRMS3'), (1, 1, 1, 1, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CurrentTotRMSImbal'), (48, 1, 48, 48, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Peak1_NegThirdAmp'), (133, 1, 133, 133, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Peak2_NegFirstAmp'), (134, 1, 134, 134, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Peak3_PosFirstAmp'), (166, 1, 166, 166, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Peak4_PosThirdAmp'), (49, 1, 49, 49, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Peak1_NegThirdFreq'), (135, 1, 135, 135, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Peak2_NegFirstFreq'), (136, 1, 136, 136, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Peak3_PosFirstFreq'), (167, 1, 167, 167, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Peak4_PosThirdFreq')
INSERT INTO [dbo].[ref_belmemex_test_mloc] ([belmemex_mloc_id], [belmemex_as_sect_id], [test_type_id], [ordering_seq], [mim_tech_id]) VALUES (64, 1, 11, 1, 8), (2, 1, 11, 2, 8), (26, 1, 11, 3, 8), (36, 1, 11, 4, 8), (131, 1, 11, 5, 8), (132, 1, 11, 6, 8), (57, 1, 11, 7, 8), (145, 1, 11, 8, 8), (146, 1, 11, 9, 8), (1, 1, 11, 10, 8), (48, 1, 11, 11, 8), (133, 1, 11, 12, 8), (134, 1, 11, 13, 8), (166, 1, 11, 14, 8), (49, 1, 11, 15, 8), (135, 1, 11, 16, 8), (136, 1, 11, 17, 8), (167, 1, 11, 18, 8), (23, 1, 11, 19, 1), (127, 1, 11, 20, 1), (128, 1, 11, 21, 1)
INSERT INTO [dbo].[ref_belmemex_test_event_num_prop] ([belmemex_mloc_id], [ordering_seq], [belmemex_as_sect_id], [test_type_id]) VALUES (58, 1, 1, 11), (45, 2, 1, 11), (10, 3, 1, 11), (93, 4, 1, 11), (94, 5, 1, 11), (162, 6, 1, 11), (163, 7, 1, 11), (103, 8, 1, 11), (104, 9, 1, 11), (91, 10, 1, 11)
-- The demodulation test (15): the values its save writes (SaveDemodData: the set-up and capture values on the test event,
-- the speed, load variation, percent of full-load current and current on the measurement event; 113 holds the 1 the save
-- writes, named nowhere) and its spectrum, stored under the phase A current's location (23, Req/EmaxGeneralSetUp.xml); its
-- speed (64) and current (57) are named with the eccentricity test's above.
INSERT INTO [dbo].[ref_belmemex_meas_loc] ([belmemex_mloc_id], [belmemex_as_sect_id], [ml_type_code], [belmemex_mloc_type_id], [ml_db_site], [ml_db_id], [eu_db_site], [eu_db_id], [eu_type_code], [belmemex_ml_name]) VALUES (95, 1, 95, 95, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'LoadVar'), (161, 1, 161, 161, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MaxLoadVar'), (113, 1, 113, 113, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Demodulation 113'), (173, 1, 173, 173, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'NPOperatingSpeed')
INSERT INTO [dbo].[ref_belmemex_test_mloc] ([belmemex_mloc_id], [belmemex_as_sect_id], [test_type_id], [ordering_seq], [mim_tech_id]) VALUES (64, 1, 15, 1, 8), (95, 1, 15, 2, 8), (161, 1, 15, 3, 8), (2, 1, 15, 4, 8), (57, 1, 15, 5, 8), (23, 1, 15, 6, 1)
INSERT INTO [dbo].[ref_belmemex_test_event_num_prop] ([belmemex_mloc_id], [ordering_seq], [belmemex_as_sect_id], [test_type_id]) VALUES (91, 1, 1, 15), (93, 2, 1, 15), (94, 3, 1, 15), (58, 4, 1, 15), (45, 5, 1, 15), (10, 6, 1, 15), (113, 7, 1, 15), (173, 8, 1, 15)
INSERT INTO [dbo].[ref_belmemex_meas_loc_type] ([belmemex_mloc_type_id], [belmemex_mloc_base_type_id]) VALUES (95, 95), (161, 161), (113, 113), (173, 173)
INSERT INTO [dbo].[ref_belmemex_mloc_base_type] ([belmemex_mloc_base_type_id], [belmemex_mloc_type_name]) VALUES (95, 'LoadVar'), (161, 'MaxLoadVar'), (113, 'Demodulation 113'), (173, 'NPOperatingSpeed')
INSERT INTO [dbo].[meas_loc_type] ([ml_db_site], [ml_db_id], [ml_type_code]) VALUES ('BELMEMEX', 1, 95), ('BELMEMEX', 1, 161), ('BELMEMEX', 1, 113), ('BELMEMEX', 1, 173)
-- Rotor evaluation (14) and DC current (20), saved by SaveRotorEvaluationData, in-rush (12, its single-channel capture:
-- SaveInRushData) and DC power (19, saved by SavePowerData as the power test): the values each save writes, by the ids
-- above and those named here after the results they hold (042 CHANNEL_NAME, ActiveTestData).
INSERT INTO [dbo].[ref_belmemex_meas_loc_type] ([belmemex_mloc_type_id], [belmemex_mloc_base_type_id]) VALUES (5, 5), (31, 31), (30, 30), (129, 129), (130, 130), (11, 11), (302, 302), (303, 303), (304, 304), (305, 305), (306, 306)
INSERT INTO [dbo].[ref_belmemex_mloc_base_type] ([belmemex_mloc_base_type_id], [belmemex_mloc_type_name]) VALUES (5, 'Slip'), (31, 'FPFreq'), (30, 'SpeedAmpA'), (129, 'SpeedAmpB'), (130, 'SpeedAmpC'), (11, 'Channel'), (302, 'CaptureLength'), (303, 'CaptureType'), (304, 'StartAmp'), (305, 'Duration'), (306, 'StartTime')
INSERT INTO [dbo].[meas_loc_type] ([ml_db_site], [ml_db_id], [ml_type_code]) VALUES ('BELMEMEX', 1, 5), ('BELMEMEX', 1, 31), ('BELMEMEX', 1, 30), ('BELMEMEX', 1, 129), ('BELMEMEX', 1, 130), ('BELMEMEX', 1, 11), ('BELMEMEX', 1, 302), ('BELMEMEX', 1, 303), ('BELMEMEX', 1, 304), ('BELMEMEX', 1, 305), ('BELMEMEX', 1, 306)
INSERT INTO [dbo].[ref_belmemex_meas_loc] ([belmemex_mloc_id], [belmemex_as_sect_id], [ml_type_code], [belmemex_mloc_type_id], [ml_db_site], [ml_db_id], [eu_db_site], [eu_db_id], [eu_type_code], [belmemex_ml_name]) VALUES (5, 1, 5, 5, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Slip'), (31, 1, 31, 31, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'FPFreq'), (30, 1, 30, 30, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'SpeedAmpA'), (129, 1, 129, 129, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'SpeedAmpB'), (130, 1, 130, 130, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'SpeedAmpC'), (11, 1, 11, 11, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Channel'), (302, 1, 302, 302, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CaptureLength'), (303, 1, 303, 303, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CaptureType'), (304, 1, 304, 304, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'StartAmp'), (305, 1, 305, 305, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Duration'), (306, 1, 306, 306, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'StartTime')
INSERT INTO [dbo].[ref_belmemex_test_mloc] ([belmemex_mloc_id], [belmemex_as_sect_id], [test_type_id], [ordering_seq], [mim_tech_id]) VALUES (36, 1, 14, 1, 8), (131, 1, 14, 2, 8), (132, 1, 14, 3, 8), (64, 1, 14, 4, 8), (5, 1, 14, 5, 8), (31, 1, 14, 6, 8), (30, 1, 14, 7, 8), (129, 1, 14, 8, 8), (130, 1, 14, 9, 8), (57, 1, 14, 10, 8), (145, 1, 14, 11, 8), (146, 1, 14, 12, 8), (2, 1, 14, 13, 8), (19, 1, 14, 14, 8), (23, 1, 14, 15, 1), (127, 1, 14, 16, 1), (128, 1, 14, 17, 1), (304, 1, 12, 1, 8), (305, 1, 12, 2, 8), (306, 1, 12, 3, 8), (23, 1, 12, 4, 1), (87, 1, 19, 1, 8), (156, 1, 19, 2, 8), (155, 1, 19, 3, 8), (9, 1, 19, 4, 8), (82, 1, 19, 5, 8), (44, 1, 19, 6, 8), (85, 1, 19, 7, 8), (154, 1, 19, 8, 8), (153, 1, 19, 9, 8), (86, 1, 19, 10, 8), (158, 1, 19, 11, 8), (157, 1, 19, 12, 8), (33, 1, 19, 13, 8), (43, 1, 19, 14, 8), (79, 1, 19, 15, 8), (149, 1, 19, 16, 8), (150, 1, 19, 17, 8), (8, 1, 19, 18, 8), (81, 1, 19, 19, 8), (78, 1, 19, 20, 8), (147, 1, 19, 21, 8), (148, 1, 19, 22, 8), (80, 1, 19, 23, 8), (205, 1, 19, 24, 8), (151, 1, 19, 25, 8), (152, 1, 19, 26, 8), (16, 1, 19, 27, 8), (121, 1, 19, 28, 8), (122, 1, 19, 29, 8), (6, 1, 19, 30, 8), (19, 1, 19, 31, 8), (18, 1, 19, 32, 8), (125, 1, 19, 33, 8), (126, 1, 19, 34, 8), (17, 1, 19, 35, 8), (200, 1, 19, 36, 8), (201, 1, 19, 37, 8), (123, 1, 19, 38, 8), (124, 1, 19, 39, 8), (53, 1, 19, 40, 8), (141, 1, 19, 41, 8), (142, 1, 19, 42, 8), (69, 1, 19, 43, 8), (52, 1, 19, 44, 8), (139, 1, 19, 45, 8), (140, 1, 19, 46, 8), (68, 1, 19, 47, 8), (51, 1, 19, 48, 8), (137, 1, 19, 49, 8), (138, 1, 19, 50, 8), (67, 1, 19, 51, 8), (54, 1, 19, 52, 8), (143, 1, 19, 53, 8), (144, 1, 19, 54, 8), (70, 1, 19, 55, 8), (27, 1, 19, 56, 8), (47, 1, 19, 57, 8), (108, 1, 19, 58, 8), (109, 1, 19, 59, 8), (110, 1, 19, 60, 8), (59, 1, 19, 61, 8), (60, 1, 19, 62, 8), (62, 1, 19, 63, 8), (61, 1, 19, 64, 8), (41, 1, 19, 65, 8), (40, 1, 19, 66, 8), (42, 1, 19, 67, 8), (76, 1, 19, 68, 8), (75, 1, 19, 69, 8), (77, 1, 19, 70, 8), (73, 1, 19, 71, 8), (72, 1, 19, 72, 8), (74, 1, 19, 73, 8), (21, 1, 19, 74, 8), (20, 1, 19, 75, 8), (22, 1, 19, 76, 8), (2, 1, 19, 77, 8), (111, 1, 19, 78, 8), (168, 1, 19, 79, 8), (169, 1, 19, 80, 8), (170, 1, 19, 81, 8), (171, 1, 19, 82, 8), (84, 1, 19, 83, 1), (159, 1, 19, 84, 1), (160, 1, 19, 85, 1), (23, 1, 19, 86, 1), (127, 1, 19, 87, 1), (128, 1, 19, 88, 1), (36, 1, 20, 1, 8), (131, 1, 20, 2, 8), (132, 1, 20, 3, 8), (64, 1, 20, 4, 8), (5, 1, 20, 5, 8), (31, 1, 20, 6, 8), (30, 1, 20, 7, 8), (129, 1, 20, 8, 8), (130, 1, 20, 9, 8), (57, 1, 20, 10, 8), (145, 1, 20, 11, 8), (146, 1, 20, 12, 8), (2, 1, 20, 13, 8), (19, 1, 20, 14, 8), (23, 1, 20, 15, 1), (127, 1, 20, 16, 1), (128, 1, 20, 17, 1)
INSERT INTO [dbo].[ref_belmemex_test_event_num_prop] ([belmemex_mloc_id], [ordering_seq], [belmemex_as_sect_id], [test_type_id]) VALUES (58, 1, 1, 14), (45, 2, 1, 14), (10, 3, 1, 14), (94, 4, 1, 14), (162, 5, 1, 14), (163, 6, 1, 14), (93, 7, 1, 14), (91, 8, 1, 14), (103, 9, 1, 14), (174, 10, 1, 14), (58, 1, 1, 12), (45, 2, 1, 12), (10, 3, 1, 12), (11, 4, 1, 12), (94, 5, 1, 12), (162, 6, 1, 12), (163, 7, 1, 12), (302, 8, 1, 12), (91, 9, 1, 12), (93, 10, 1, 12), (303, 11, 1, 12), (97, 1, 1, 19), (98, 2, 1, 19), (99, 3, 1, 19), (100, 4, 1, 19), (102, 5, 1, 19), (164, 6, 1, 19), (165, 7, 1, 19), (91, 8, 1, 19), (93, 9, 1, 19), (58, 10, 1, 19), (45, 11, 1, 19), (10, 12, 1, 19), (101, 13, 1, 19), (94, 14, 1, 19), (162, 15, 1, 19), (163, 16, 1, 19), (175, 17, 1, 19), (174, 18, 1, 19), (58, 1, 1, 20), (45, 2, 1, 20), (10, 3, 1, 20), (94, 4, 1, 20), (162, 5, 1, 20), (163, 6, 1, 20), (93, 7, 1, 20), (91, 8, 1, 20), (103, 9, 1, 20), (174, 10, 1, 20)
-- The six-channel in-rush (type 12, capture type 6, which SaveInRushData saves as mcm; the single channel, saved as point,
-- leaves out all but the phase settings): its PT, voltage scale factors and phase settings, the peaks of V1-V3 and I1-I3 and
-- their raw and RMS channels (the RMS of I1 is the raw channel 23), which the test history reads back (clsInRushStartUp).
INSERT INTO [dbo].[ref_belmemex_meas_loc_type] ([belmemex_mloc_type_id], [belmemex_mloc_base_type_id]) VALUES (307, 307), (308, 308), (309, 309), (310, 310), (311, 311), (312, 312), (313, 313), (314, 314), (315, 315), (316, 316), (317, 317), (318, 318), (319, 319), (321, 321), (322, 322), (323, 323), (324, 324)
INSERT INTO [dbo].[ref_belmemex_mloc_base_type] ([belmemex_mloc_base_type_id], [belmemex_mloc_type_name]) VALUES (307, 'PeakI1'), (308, 'PeakV1'), (309, 'PeakV2'), (310, 'PeakI2'), (311, 'PeakV3'), (312, 'PeakI3'), (313, 'RawV1'), (314, 'RawI1'), (315, 'RawV2'), (316, 'RawI2'), (317, 'RawV3'), (318, 'RawI3'), (319, 'RmsV1'), (321, 'RmsV2'), (322, 'RmsI2'), (323, 'RmsV3'), (324, 'RmsI3')
INSERT INTO [dbo].[meas_loc_type] ([ml_db_site], [ml_db_id], [ml_type_code]) VALUES ('BELMEMEX', 1, 307), ('BELMEMEX', 1, 308), ('BELMEMEX', 1, 309), ('BELMEMEX', 1, 310), ('BELMEMEX', 1, 311), ('BELMEMEX', 1, 312), ('BELMEMEX', 1, 313), ('BELMEMEX', 1, 314), ('BELMEMEX', 1, 315), ('BELMEMEX', 1, 316), ('BELMEMEX', 1, 317), ('BELMEMEX', 1, 318), ('BELMEMEX', 1, 319), ('BELMEMEX', 1, 321), ('BELMEMEX', 1, 322), ('BELMEMEX', 1, 323), ('BELMEMEX', 1, 324)
INSERT INTO [dbo].[ref_belmemex_meas_loc] ([belmemex_mloc_id], [belmemex_as_sect_id], [ml_type_code], [belmemex_mloc_type_id], [ml_db_site], [ml_db_id], [eu_db_site], [eu_db_id], [eu_type_code], [belmemex_ml_name]) VALUES (307, 1, 307, 307, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PeakI1'), (308, 1, 308, 308, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PeakV1'), (309, 1, 309, 309, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PeakV2'), (310, 1, 310, 310, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PeakI2'), (311, 1, 311, 311, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PeakV3'), (312, 1, 312, 312, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PeakI3'), (313, 1, 313, 313, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RawV1'), (314, 1, 314, 314, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RawI1'), (315, 1, 315, 315, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RawV2'), (316, 1, 316, 316, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RawI2'), (317, 1, 317, 317, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RawV3'), (318, 1, 318, 318, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RawI3'), (319, 1, 319, 319, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RmsV1'), (321, 1, 321, 321, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RmsV2'), (322, 1, 322, 322, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RmsI2'), (323, 1, 323, 323, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RmsV3'), (324, 1, 324, 324, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RmsI3')
INSERT INTO [dbo].[ref_belmemex_test_mloc] ([belmemex_mloc_id], [belmemex_as_sect_id], [test_type_id], [ordering_seq], [mim_tech_id]) VALUES (307, 1, 12, 5, 8), (308, 1, 12, 6, 8), (309, 1, 12, 7, 8), (310, 1, 12, 8, 8), (311, 1, 12, 9, 8), (312, 1, 12, 10, 8), (313, 1, 12, 11, 1), (314, 1, 12, 12, 1), (315, 1, 12, 13, 1), (316, 1, 12, 14, 1), (317, 1, 12, 15, 1), (318, 1, 12, 16, 1), (319, 1, 12, 17, 1), (321, 1, 12, 18, 1), (322, 1, 12, 19, 1), (323, 1, 12, 20, 1), (324, 1, 12, 21, 1)
INSERT INTO [dbo].[ref_belmemex_test_event_num_prop] ([belmemex_mloc_id], [ordering_seq], [belmemex_as_sect_id], [test_type_id]) VALUES (97, 12, 1, 12), (102, 13, 1, 12), (164, 14, 1, 12), (165, 15, 1, 12), (98, 16, 1, 12), (99, 17, 1, 12), (100, 18, 1, 12)
-- The measurement types of the MCE tests' set-up values Test Voltage (71) and Test Duration (89), which the test screens
-- save with each test and the summary reports read.
INSERT INTO [dbo].[ref_belmemex_meas_loc_type] ([belmemex_mloc_type_id], [belmemex_mloc_base_type_id]) VALUES (71, 71), (89, 89)
-- The induction motor's global warning limits (005 getGlobalAATemplate, keyed by the type's id; the add-asset window
-- gives them to each new asset of the type): voltage and current imbalance of the EMAX power test, alert above (calc
-- type 1, severity 5) and alarm above (calc type 5, severity 10), each settable from 0 to 100 % with two decimals.
-- The global limits are the system's own: their author (by_agent_uuid, which the data layer's global list joins to
-- agent: 032 q_belmemex_aa_by_belmemex_global, read when a warning template is made) is the system agent, on no site.
INSERT INTO [dbo].[agent] ([agent_uuid], [name], [agent_db_site], [agent_db_id], [agent_type_code], [org_agent_site], [rstat_type_code]) VALUES ('00000000-0000-0000-0000-000000000001', 'BelmeMex', 'BELMEMEX', 1, 1, 'BELMEMEX', 1)
INSERT INTO [dbo].[aa_belmemex_global] ([belmemex_g_aa_id], [belmemex_as_type_id], [by_agent_uuid], [rstat_type_code]) VALUES (1, 1, '00000000-0000-0000-0000-000000000001', 1)
INSERT INTO [dbo].[severity_type] ([severity_rank]) VALUES ('5'), ('10')
INSERT INTO [dbo].[ref_belmemex_aa_meas_loc] ([belmemex_as_sect_id], [belmemex_mloc_id], [belmemex_mloc_type_id], [min_value], [max_value], [decimal_point]) VALUES (1, 82, 82, 0, 100, 2), (1, 19, 19, 0, 100, 2)
INSERT INTO [dbo].[ref_belmemex_aa_mloc_grp] ([belmemex_as_sect_id], [belmemex_mloc_type_id], [ordering_seq]) VALUES (1, 82, 1), (1, 19, 2)
INSERT INTO [dbo].[aa_belmemex_global_mloc] ([belmemex_mloc_id], [severity_rank_id], [calc_type_id], [belmemex_as_sect_id], [belmemex_g_aa_id], [value], [lc_color_code], [rstat_type_code]) VALUES (82, 5, 1, 1, 1, '2', '255,255,0', 1), (82, 10, 5, 1, 1, '3', '255,0,0', 1), (19, 5, 1, 1, 1, '10', '255,255,0', 1), (19, 10, 5, 1, 1, '15', '255,0,0', 1)
INSERT INTO [dbo].[ref_belmemex_as_classifs_subtypes] ([belmemex_as_type_id], [as_db_site], [as_db_id], [as_type_code]) VALUES (1, 'BELMEMEX', 1, 1)
INSERT INTO [dbo].[ref_belmemex_groups] ([group_id], [np_ordering_seq], [group_name]) VALUES (1, 1, 'Nameplate')
INSERT INTO [dbo].[ref_belmemex_asset_group] ([group_id], [belmemex_as_type_id]) VALUES (1, 1)
-- The nameplate of the motors (032 getAssetTemplate's asset_num_tmp, the add-asset window's Nameplate tab, group 1 as 039
-- ClsUtil reads the voltage by; getBelmeMexAssetSummaryList, q_belmemex_as_sum, for the items with a summary place), by the
-- ids the components read (039 CalculateScaleFactor 9 volts, 8 HP, 10 FLA; 042 ActiveTestData/ClsVariableType 13 speed,
-- 31 line frequency, 6 power factor, 11 efficiency, 4 rotor bars; 034 12 service factor, 7 kW) and the type codes the data is stored
-- and searched under (032 q_belmemex_asset_inventory 98 voltage, 96 HP, 115 FLA, 123 speed; q_belmemex_motor_search
-- 9/98, 8/96, 10/115, 13/123, 7/61; 005 FormAddAsset 96 HP / 61 kW; 034 118 efficiency, 4 frequency; 019 34 bars), site
-- 0000000000000000, units of site 0000000000000000 db 0 (042 reads the items by that unit site; 019 AssetProperties the
-- horsepower by its unit 243). The efficiency is a fraction, as the power factor (0 to 1: the EMAX results and the cost
-- analysis take it into 034 AssetCalculations.CalculateEfficiency as it is). The DC motor (type 4) has the three the MCE
-- standard test reads.
-- The service factor is a fixed list (list_style 2, a tinyint, as 034 FormInsufficientData compares it with the Byte 2):
-- 034's missing-data dialog offers its min to max (1 to 1.5) by 0.05, the add-asset window and nameplate tab list 1 of
-- ref_belmemex_np_values, the same values (005 setupComboBox by the motor's belmemex_np_ref_id).
INSERT INTO [dbo].[eng_unit_type] ([eu_db_site], [eu_type_code], [eu_db_id], [ru_type_code], [name], [belmemex_eu_name_abbr]) VALUES ('0000000000000000', 243, 0, 1, 'Horsepower', 'HP'), ('0000000000000000', 244, 0, 1, 'Volts', 'V'), ('0000000000000000', 245, 0, 1, 'Amps', 'A'), ('0000000000000000', 246, 0, 1, 'RPM', 'RPM'), ('0000000000000000', 247, 0, 1, 'Hertz', 'Hz'), ('0000000000000000', 249, 0, 1, 'Kilowatts', 'kW'), ('0000000000000000', 250, 0, 1, 'Percent', '%'), ('0000000000000000', 251, 0, 1, 'None', '')
INSERT INTO [dbo].[as_num_dat_type] ([an_db_site], [an_db_id], [an_type_code]) VALUES ('0000000000000000', 1, 96), ('0000000000000000', 1, 98), ('0000000000000000', 1, 115), ('0000000000000000', 1, 123), ('0000000000000000', 1, 4), ('0000000000000000', 1, 61), ('0000000000000000', 1, 118), ('0000000000000000', 1, 120), ('0000000000000000', 1, 119), ('0000000000000000', 1, 34)
INSERT INTO [dbo].[ref_belmemex_as_nc_type] ([belmemex_as_nc_type_id], [anc_type_code], [anc_db_site], [anc_db_id], [num_or_chr], [eu_db_site], [eu_db_id], [eu_type_code], [Is_np_search], [belmemex_point_name], [min_value], [max_value], [decimal_point], [belmemex_eu_name_abbr]) VALUES (8, 96, '0000000000000000', 1, 'N', '0000000000000000', 0, 243, 1, 'Horsepower', 0, 100000, 1, 'HP'), (9, 98, '0000000000000000', 1, 'N', '0000000000000000', 0, 244, 1, 'Voltage', 0, 100000, 0, 'V'), (10, 115, '0000000000000000', 1, 'N', '0000000000000000', 0, 245, 1, 'Full Load Amps', 0, 100000, 1, 'A'), (13, 123, '0000000000000000', 1, 'N', '0000000000000000', 0, 246, 1, 'Speed', 0, 100000, 0, 'RPM'), (31, 4, '0000000000000000', 1, 'N', '0000000000000000', 0, 247, 1, 'Line Frequency', 0, 1000, 0, 'Hz'), (7, 61, '0000000000000000', 1, 'N', '0000000000000000', 0, 249, 1, 'Kilowatts', 0, 100000, 2, 'kW'), (11, 118, '0000000000000000', 1, 'N', '0000000000000000', 0, 251, 1, 'Efficiency', 0, 1, 3, ''), (6, 120, '0000000000000000', 1, 'N', '0000000000000000', 0, 251, 1, 'Power Factor', 0, 1, 2, ''), (4, 34, '0000000000000000', 1, 'N', '0000000000000000', 0, 251, 1, 'Rotor Bars', 0, 1000, 0, '')
INSERT INTO [dbo].[ref_belmemex_as_nc_type] ([belmemex_as_nc_type_id], [anc_type_code], [anc_db_site], [anc_db_id], [num_or_chr], [list_style], [eu_db_site], [eu_db_id], [eu_type_code], [Is_np_search], [belmemex_point_name], [min_value], [max_value], [decimal_point], [belmemex_eu_name_abbr]) VALUES (12, 119, '0000000000000000', 1, 'N', 2, '0000000000000000', 0, 251, 1, 'Service Factor', 1, 1.5, 2, '')
INSERT INTO [dbo].[ref_belmemex_asset_np_num_props] ([an_db_site], [an_db_id], [an_type_code], [belmemex_as_type_id], [eu_db_site], [eu_db_id], [eu_type_code], [group_id]) VALUES ('0000000000000000', 1, 96, 1, '0000000000000000', 0, 243, 1), ('0000000000000000', 1, 98, 1, '0000000000000000', 0, 244, 1), ('0000000000000000', 1, 115, 1, '0000000000000000', 0, 245, 1), ('0000000000000000', 1, 123, 1, '0000000000000000', 0, 246, 1), ('0000000000000000', 1, 4, 1, '0000000000000000', 0, 247, 1), ('0000000000000000', 1, 61, 1, '0000000000000000', 0, 249, 1), ('0000000000000000', 1, 118, 1, '0000000000000000', 0, 251, 1), ('0000000000000000', 1, 120, 1, '0000000000000000', 0, 251, 1), ('0000000000000000', 1, 119, 1, '0000000000000000', 0, 251, 1), ('0000000000000000', 1, 96, 4, '0000000000000000', 0, 243, 1), ('0000000000000000', 1, 98, 4, '0000000000000000', 0, 244, 1), ('0000000000000000', 1, 115, 4, '0000000000000000', 0, 245, 1), ('0000000000000000', 1, 34, 1, '0000000000000000', 0, 251, 1)
INSERT INTO [dbo].[ref_belmemex_grp_as_nc_type] ([belmemex_as_nc_type_id], [group_id], [as_db_site], [as_db_id], [as_type_code], [ordering_seq], [np_sum_ordering_seq], [belmemex_as_type_id], [required], [is_drive_enabled], [enabled_state]) VALUES (8, 1, 'BELMEMEX', 1, 1, 1, 1, 1, 1, 0, 1), (9, 1, 'BELMEMEX', 1, 1, 2, 2, 1, 0, 0, 1), (10, 1, 'BELMEMEX', 1, 1, 3, 3, 1, 0, 0, 1), (13, 1, 'BELMEMEX', 1, 1, 4, 4, 1, 0, 0, 1), (31, 1, 'BELMEMEX', 1, 1, 5, 5, 1, 0, 0, 1), (7, 1, 'BELMEMEX', 1, 1, 6, 6, 1, 0, 0, 1), (11, 1, 'BELMEMEX', 1, 1, 7, 7, 1, 0, 0, 1), (6, 1, 'BELMEMEX', 1, 1, 8, 8, 1, 0, 0, 1), (8, 1, 'BELMEMEX', 1, 4, 1, 1, 4, 1, 0, 1), (9, 1, 'BELMEMEX', 1, 4, 2, 2, 4, 0, 0, 1), (10, 1, 'BELMEMEX', 1, 4, 3, 3, 4, 0, 0, 1), (4, 1, 'BELMEMEX', 1, 1, 10, 10, 1, 0, 0, 1)
INSERT INTO [dbo].[ref_belmemex_grp_as_nc_type] ([belmemex_as_nc_type_id], [group_id], [as_db_site], [as_db_id], [as_type_code], [ordering_seq], [np_sum_ordering_seq], [belmemex_as_type_id], [belmemex_np_ref_id], [required], [is_drive_enabled], [enabled_state]) VALUES (12, 1, 'BELMEMEX', 1, 1, 9, 9, 1, 1, 0, 0, 1)
INSERT INTO [dbo].[ref_belmemex_np_values] ([np_value], [np_value_id], [np_list_id], [ordering_seq]) VALUES ('1.00', 1, 1, 1), ('1.05', 2, 1, 2), ('1.10', 3, 1, 3), ('1.15', 4, 1, 4), ('1.20', 5, 1, 5), ('1.25', 6, 1, 6), ('1.30', 7, 1, 7), ('1.35', 8, 1, 8), ('1.40', 9, 1, 9), ('1.45', 10, 1, 10), ('1.50', 11, 1, 11)
-- The induction motor's fault-zone template (037 CalcFaultZone through 032 q_faultzone_report_template: the asset summary,
-- Diagnostics > Fault Zones, the process layer's fault zones): its zones by the ids the calculator rates them by (2 insulation,
-- 5 air gap from the eccentricity test's four peaks), each on a stator reading its MCE or EMAX test saves (the types of
-- CalcFaultZone's mLocTypeName): phase resistance and resistive imbalance of the standard test (5), the PI of the PI test
-- (2), the voltage imbalance of the power test (13).
INSERT INTO [dbo].[ref_belmemex_faultzone] ([faultzone_id], [faultzone_name], [zone_ordering_seq]) VALUES (1, 'Stator', 1), (2, 'Insulation', 2), (3, 'Power Circuit', 3), (5, 'Air Gap', 5), (6, 'Power Quality', 6)
INSERT INTO [dbo].[ref_faultzone_template] ([faultzone_id], [belmemex_mloc_type_id], [test_type_id], [belmemex_as_type_id], [belmemex_as_sect_id], [belmemex_mloc_base_type_id], [test_ordering_seq]) VALUES (1, 29, 5, 1, 1, 29, 1), (2, 56, 2, 1, 1, 56, 1), (3, 4, 5, 1, 1, 4, 1), (5, 48, 11, 1, 1, 48, 1), (5, 133, 11, 1, 1, 133, 2), (5, 134, 11, 1, 1, 134, 3), (5, 166, 11, 1, 1, 166, 4), (6, 82, 13, 1, 1, 82, 1)
INSERT INTO [dbo].[ref_faultzone_mloc_label] ([belmemex_mloc_type_id], [display_label]) VALUES (29, 'Resistance Ph-Ph'), (56, 'PI'), (4, 'Resistive Imbalance'), (48, 'Peak 1'), (133, 'Peak 2'), (134, 'Peak 3'), (166, 'Peak 4'), (82, 'Voltage Imbalance')
-- The DC motor's (type 4): its insulation zone alone, which the calculator rates for a DC asset on the armature by the RTG
-- of the DC standard test (7) and the differential current of the DC power test (19, the EMAX DC auto test's).
INSERT INTO [dbo].[ref_faultzone_template] ([faultzone_id], [belmemex_mloc_type_id], [test_type_id], [belmemex_as_type_id], [belmemex_as_sect_id], [belmemex_mloc_base_type_id], [test_ordering_seq]) VALUES (2, 15, 7, 4, 4, 15, 1), (2, 171, 19, 4, 4, 171, 2)
INSERT INTO [dbo].[ref_faultzone_mloc_label] ([belmemex_mloc_type_id], [display_label]) VALUES (15, 'RTG'), (171, 'Differential Current')
GO
-- The agent group types (048 create-group wizard, fillAgentGroupTemplate): 1 enterprise, 0 local.
INSERT INTO [dbo].[ref_belmemex_agent_group_type] ([belmemex_agent_group_type_id], [agent_group_type_name]) VALUES (1, 'Enterprise'), (0, 'Local')
-- The type of the accounts the account manager creates (048 frmCreateAgentWizard: agent_db_site 0000000000000000, db id 1,
-- type 3), which the agent list joins (032 q_belmemex_agent_list: the schedule message's agents, the account lists).
INSERT INTO [dbo].[agent_type] ([agent_db_site], [agent_db_id], [agent_type_code]) VALUES ('0000000000000000', 1, 3)
-- The account roles the create-account wizard offers (q_belmemex_agent_role_type_list), on the role site the data layer
-- reads an account's role from (PDL getAgentAccountSettingsList: 000003F0066FD34F, 0); 0 is the global administrator.
INSERT INTO [dbo].[agent_role_type] ([ag_role_type_code], [ag_role_db_site], [ag_role_db_id], [name]) VALUES (0, '000003F0066FD34F', 0, 'Global Administrator'), (1, '000003F0066FD34F', 0, 'Administrator'), (2, '000003F0066FD34F', 0, 'User')
GO
-- The database's version row (the db_version setup.isn names), which the main program's database check at its start, DataSync's
-- version comparison and the Utility's and the account manager's server settings read; those settings (data_value, encoded)
-- are the administrator's, written by the Utility's server key.
INSERT INTO [dbo].[db_info] ([version_id], [db_version]) VALUES (1040, '1040.0.0')
GO
-- The group rights set-up lists (032 getGroupRightsSetUp, 048 FormGroupRights): the rights categories, numbered 1 on
-- in list order (the window takes a category's place in its list as its right_group_id; 7 holds the user interfaces),
-- and the rights by the numbers the program checks them by (belmemex.util.agentRightsEnum; 22 the window's default).
INSERT INTO [dbo].[ref_belmemex_rights_group] ([right_group_id], [name]) VALUES (1, 'Assets'), (2, 'Tests'), (3, 'Messages'), (4, 'Schedules'), (5, 'Models and Warnings'), (6, 'Administration'), (7, 'User Interface')
INSERT INTO [dbo].[ref_belmemex_rights_id] ([right_id], [right_group_id], [name], [description], [ordering_seq], [isAllowed]) VALUES
    (1, 6, 'User_write', 'Write user data', 1, 0), (2, 1, 'EditAsset', 'Edit assets', 2, 0), (3, 2, 'rightsteststarting', 'Start tests', 3, 0),
    (4, 3, 'UserCanComposeAssetMsg', 'Compose asset messages', 4, 0), (5, 3, 'composeMsgs', 'Compose messages', 5, 0), (6, 3, 'MessageCreate', 'Create messages', 6, 0),
    (7, 3, 'MessageDelete', 'Delete messages', 7, 0), (8, 4, 'AssetScheduleManage', 'Manage asset schedules', 8, 0), (9, 4, 'AssetScheduleUpdate', 'Update asset schedules', 9, 0),
    (10, 1, 'agentAssetUpdate', 'Add Asset', 10, 0), (20, 2, 'CreateStandardData', 'Create standard data', 20, 0), (21, 2, 'PerformTests', 'Perform tests', 21, 0),
    (22, 7, 'MCEGold', 'MCEGold desktop', 22, 0), (40, 1, 'CreateAsset', 'Create assets', 40, 0), (41, 2, 'performTest', 'Perform a test', 41, 0),
    (42, 5, 'AA_WARNING_SETTINGS', 'Warning settings', 42, 0), (43, 6, 'CanSave', 'Save', 43, 0), (44, 2, 'EAC_TS_CHANNEL', 'EAC test channels', 44, 0),
    (45, 2, 'EAC_TS_CHANNEL_RUN_TESTS', 'Run EAC channel tests', 45, 0), (46, 6, 'LimitedAdmin', 'Limited administration', 46, 0), (47, 5, 'MODEL_ASSIGN', 'Assign models', 47, 0),
    (48, 5, 'MODEL_DIRECT_ASSIGN', 'Assign models directly', 48, 0), (49, 5, 'MotorESI', 'Motor ESI', 49, 0), (50, 1, 'acnode_group_insert', 'Add folders', 50, 0),
    (51, 1, 'asset_duplicate', 'Duplicate assets', 51, 0), (52, 1, 'asset_maint', 'Asset maintenance', 52, 0), (53, 2, 'baseline', 'Baselines', 53, 0),
    (54, 5, 'cLO', 'cLO', 54, 0), (55, 6, 'changeOptions', 'Change options', 55, 0), (56, 6, 'createWatchlist', 'Create watch lists', 56, 0),
    (57, 6, 'delete', 'Delete', 57, 0), (58, 1, 'manageAsset', 'Manage assets', 58, 0), (59, 1, 'newAsset', 'New asset', 59, 0),
    (60, 1, 'procstruct_layout', 'Plant layout', 60, 0), (61, 5, 'setcc', 'Set cc', 61, 0), (62, 2, 'testSetup', 'Test setup', 62, 0),
    (63, 2, 'testSetupEdit', 'Edit test setup', 63, 0), (64, 1, 'writeasset', 'Write assets', 64, 0), (65, 5, 'EditInvestigation', 'Edit investigations', 65, 0),
    (66, 6, 'AgentComponent', 'Account component', 66, 0)
-- EMAX: the probe the shipped calibration files name (019 EmaxCal.xml, emaxprb.xml: index 1, 'Probe 1'),
-- which the test set-up's probe list offers (032 q_belmemex_test_probe).
INSERT INTO [dbo].[ref_belmemex_probes] ([probe_id], [name]) VALUES (1, 'Probe 1')
-- The AC in-rush (test type 12): the set-up items its test selection panels and capture read besides line frequency,
-- CT and capture length (019 FormTestSelectController Load_PanelPotentialTrans/PhaseConfig/InRushTop/InrushPreTrigger,
-- PowerTest getTestSetUp): PT 7, phase configuration 8, channel 4 (I1-I3 as 0-2), pre-trigger length 6, trigger
-- type 2, trigger factor 3, as ts 40-45.
INSERT INTO [dbo].[ref_belmemex_ts_nc_type] ([ts_nc_id], [wv_ts_name], [ts_point_name], [ts_point_name_abbr], [rstat_type_code]) VALUES (4, 'Channel Number', 'Channel Number', 'CH', 1)
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (7, 12, 40, 1, 'BELMEMEX', 1, 1, 7, 4, 1, 0, 1, 10000), (8, 12, 41, 1, 'BELMEMEX', 1, 1, 8, 5, 1, 0, 0, 1), (4, 12, 42, 1, 'BELMEMEX', 1, 1, 4, 6, 1, 0, 0, 2), (6, 12, 43, 1, 'BELMEMEX', 1, 1, 6, 7, 1, 0, 1, 10), (2, 12, 44, 1, 'BELMEMEX', 1, 1, 2, 8, 1, 0, 0, 1), (3, 12, 45, 1, 'BELMEMEX', 1, 1, 3, 9, 1, 0, 1, 10)
INSERT INTO [dbo].[ref_belmemex_ts_list_values] ([ts_list_id], [ts_list_value], [ordering_seq], [ts_list_item_id], [ts_caption]) VALUES (4, '0', 1, 25, 'I1'), (4, '1', 2, 26, 'I2'), (4, '2', 3, 27, 'I3')
-- The in-rush's capture type (set-up item 26: 1 a single channel, 6 six channels, as 019 FormTestSelectController.CaptureType
-- and 026 InRushCaptureTypes read it), phase angle 21 and missing currents 12 (the simplified set-up's InRushTestSetup), as ts 46-48.
INSERT INTO [dbo].[ref_belmemex_ts_nc_type] ([ts_nc_id], [wv_ts_name], [ts_point_name], [ts_point_name_abbr], [rstat_type_code]) VALUES (26, 'Capture Type', 'Capture Type', 'CAP', 1)
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (26, 12, 46, 1, 'BELMEMEX', 1, 1, 26, 10, 1, 0, 1, 6), (21, 12, 47, 1, 'BELMEMEX', 1, 1, 21, 11, 1, 0, 0, 1), (12, 12, 48, 1, 'BELMEMEX', 1, 1, 12, 12, 1, 0, 0, 3)
INSERT INTO [dbo].[ref_belmemex_ts_list_values] ([ts_list_id], [ts_list_value], [ordering_seq], [ts_list_item_id], [ts_caption]) VALUES (26, '1', 1, 28, 'Single Channel'), (26, '6', 2, 29, 'Six Channels')
-- The induction motor's PdMAEYE channel (005 FormEditSegment's link to an EAM): its SCM slot default (current on
-- slot 1 of the stator), its single-mode mapping, and its global channel test set-up (ts_belmemex_global 1, by the
-- system agent) with the channel set-up items of the power test, CT (1) and PT (7), as channel ts 1 and 2.
INSERT INTO [dbo].[ref_belmemex_scm_asset_config_defaults] ([belmemex_as_type_id], [application_type], [belmemex_as_sect_id], [slot], [has_drive]) VALUES (1, 'current', 1, '1', '0')
INSERT INTO [dbo].[ref_belmemex_channel_mapping] ([belmemex_as_type_id], [multi_mode], [belmemex_channel_mapping], [enable_mapping]) VALUES (1, '1', 'M1', '1')
INSERT INTO [dbo].[ts_belmemex_global] ([belmemex_g_ts_id], [belmemex_as_type_id], [by_agent_uuid]) VALUES (1, 1, '00000000-0000-0000-0000-000000000001')
INSERT INTO [dbo].[ref_belmemex_channel_ts_setup] ([ts_nc_id], [channel_ts_id], [eu_db_site], [eu_db_id], [eu_type_code], [test_type_id], [belmemex_as_sect_id], [ordering_seq]) VALUES (1, 1, 'BELMEMEX', 1, 1, 13, 1, 1), (7, 2, 'BELMEMEX', 1, 1, 13, 1, 2)
INSERT INTO [dbo].[ts_belmemex_channel_global_num_data] ([belmemex_channel_g_ts_id], [channel_ts_id]) VALUES (1, 1), (1, 2)
-- Messaging (043, 025): the message classes (1 asset notes, 2 event messages) and types by the numbers of
-- 043 messageTypes, each in its class; the message characteristics (q_belmemex_msg_chr_tmp / _num_tmp, by
-- belmemex_msg_nc_type_id): 1 the section and 2 the test type of a diagnostic note (FormCompose.SaveNotesInfo), the
-- section of a warning settings change, the test type of a pretest note (005 createPreTestMsg), and the numeric 3, the
-- new health level of a health level change (composeHealthLevelChangeMsg).
INSERT INTO [dbo].[ref_belmemex_msg_class] ([msg_class_id], [description]) VALUES (1, 'Asset'), (2, 'Event')
INSERT INTO [dbo].[ref_belmemex_msg_type] ([msg_type_id], [msg_type_name]) VALUES (1, 'Diagnostic'), (2, 'Alarm Detection'), (3, 'Fault Detection'), (4, 'Fault Report'), (5, 'Repair Report'), (6, 'Warning Settings Change'), (7, 'Health Level Change'), (8, 'Pretest Note'), (9, 'Asset Schedule'), (10, 'Segment Schedule'), (11, 'Schedule Audit'), (12, 'Event Message')
INSERT INTO [dbo].[ref_belmemex_msg_group] ([msg_type_id], [msg_class_id]) VALUES (1, 1), (2, 1), (3, 1), (4, 1), (5, 1), (6, 1), (7, 1), (8, 1), (9, 1), (10, 1), (11, 1), (12, 2)
INSERT INTO [dbo].[ref_belmemex_msg_nc_type] ([belmemex_msg_nc_type_id], [eu_db_site], [eu_db_id], [eu_type_code], [num_or_chr]) VALUES (1, 'BELMEMEX', 1, 1, 'C'), (2, 'BELMEMEX', 1, 1, 'C'), (3, 'BELMEMEX', 1, 1, 'N')
INSERT INTO [dbo].[ref_belmemex_grp_msg_nc_type] ([belmemex_msg_nc_type_id], [msg_type_id]) VALUES (1, 1), (2, 1), (1, 6), (3, 7), (2, 8)
-- The pretest notes a new asset gets (043 insertNewAssetMsgs, 005 createPreTestMsg), for the standard test and the power test.
INSERT INTO [dbo].[ref_belmemex_pre_test_msgs] ([test_type_id], [message]) VALUES (5, 'Check the test leads and that the motor is de-energized.'), (13, 'Check the current clamps before the power test.')
-- The schedule audit states (043 FormAudit, 031 scheduler; 13, completed, the one offered in the message inbox).
INSERT INTO [dbo].[ref_belmemex_schedule_audit_type] ([sched_audit_db_site], [sched_audit_db_id], [sched_audit_type_code], [name], [lc_isUsed]) VALUES ('0000000000000000', 0, 12, 'Pending', 1), ('0000000000000000', 0, 13, 'Completed', 1)
-- The event types of the EAC's event messages, with the name the Message Center's event list shows (event_type_name).
INSERT INTO [dbo].[ref_belmemex_event_type] ([UUID], [event_type_name]) VALUES ('E7E00000-0000-4000-8000-000000000001', 'Asset test due at [Site Name]'), ('E7E00000-0000-4000-8000-000000000002', 'Agent schedule changed'), ('E7E00000-0000-4000-8000-000000000003', 'Asset alarm'), ('E7E00000-0000-4000-8000-000000000004', 'Asset all clear')
-- The induction motor's fault zones (getBelmeMexFaultZoneList) and the default texts a new warning template copies
-- (043 insertNewUserAATmpMsgs): a description and an alarm recommendation for each zone, a description for each
-- measurement type of its warning settings (82 voltage imbalance, 19 current imbalance).
INSERT INTO [dbo].[ref_belmemex_asset_faultzone_type] ([faultzone_id], [belmemex_as_type_id]) VALUES (1, 1), (2, 1), (3, 1), (5, 1), (6, 1)
INSERT INTO [dbo].[ref_belmemex_faultzone_desc] ([faultzone_id], [belmemex_as_type_id], [description]) VALUES (1, 1, 'Stator windings and their turn-to-turn insulation.'), (2, 1, 'Insulation of the windings to ground.'), (3, 1, 'Connections and cables from the motor control center to the motor.'), (5, 1, 'Air gap between rotor and stator.'), (6, 1, 'Quality of the supply voltage.')
INSERT INTO [dbo].[ref_belmemex_faultzone_rec] ([faultzone_id], [belmemex_as_type_id], [severity_rank], [recommendation]) VALUES (1, 1, '10', 'Test the stator windings and plan a rewind.'), (2, 1, '10', 'Dry or clean the windings and test the insulation again.'), (3, 1, '10', 'Check and tighten the connections.'), (5, 1, '10', 'Check the bearings and the rotor alignment.'), (6, 1, '10', 'Check the supply voltages and their balance.')
-- The DC motor's insulation zone, its description and alarm recommendation.
INSERT INTO [dbo].[ref_belmemex_asset_faultzone_type] ([faultzone_id], [belmemex_as_type_id]) VALUES (2, 4)
INSERT INTO [dbo].[ref_belmemex_faultzone_desc] ([faultzone_id], [belmemex_as_type_id], [description]) VALUES (2, 4, 'Insulation of the armature to ground.')
INSERT INTO [dbo].[ref_belmemex_faultzone_rec] ([faultzone_id], [belmemex_as_type_id], [severity_rank], [recommendation]) VALUES (2, 4, '10', 'Dry or clean the armature and test the insulation again.')
INSERT INTO [dbo].[ref_belmemex_mloc_base_type_desc] ([belmemex_mloc_base_type_id], [belmemex_as_type_id], [description]) VALUES (82, 1, 'Voltage imbalance between the phases.'), (19, 1, 'Current imbalance between the phases.')
-- The induction motor's MCE warning point (005 Manage Models shows the first technology's points first and selects its
-- first, FormManageModels.ApplyChangesAndSectionTabs): the resistive imbalance (4) of the standard test on the stator, settable from 0 to 100 %.
INSERT INTO [dbo].[ref_belmemex_aa_meas_loc] ([belmemex_as_sect_id], [belmemex_mloc_id], [belmemex_mloc_type_id], [min_value], [max_value], [decimal_point]) VALUES (1, 4, 4, 0, 100, 2)
INSERT INTO [dbo].[ref_belmemex_aa_mloc_grp] ([belmemex_as_sect_id], [belmemex_mloc_type_id], [ordering_seq]) VALUES (1, 4, 3)
GO
-- The units of the MCE tests' set-up values (the summary reports show them with the value: 71 and 89 below) and of the
-- test set-up's ambient temperature (005 TestSetupDataInterface reads it by unit 41).
INSERT INTO [dbo].[eng_unit_type] ([eu_db_site], [eu_type_code], [eu_db_id], [ru_type_code], [name], [belmemex_eu_name_abbr]) VALUES ('BELMEMEX', 2, 1, 1, 'Volts', 'V'), ('BELMEMEX', 3, 1, 1, 'Seconds', 's'), ('BELMEMEX', 41, 1, 1, 'Degrees C', 'C')
GO
-- The DC motor (belmemex_as_type_id 4, as 039 names it) with its armature (section 4) and field (5), the sections 039's
-- DC combo test tests (FormComboTest, ComboTestController), and its test locations.
INSERT INTO [dbo].[ref_belmemex_asset_type] ([as_type_code], [as_db_site], [as_db_id], [belmemex_as_type_id], [belmemex_as_class_id], [belmemex_as_type_name]) VALUES (4, 'BELMEMEX', 1, 4, 1, 'DC Motor')
INSERT INTO [dbo].[asset_type] ([as_db_site], [as_db_id], [as_type_code]) VALUES ('BELMEMEX', 1, 4)
INSERT INTO [dbo].[ref_belmemex_mim_as_type] ([belmemex_as_type_id], [as_type_code], [as_db_id], [as_db_site]) VALUES (4, 4, 1, 'BELMEMEX')
INSERT INTO [dbo].[ref_belmemex_as_classifs_subtypes] ([belmemex_as_type_id], [as_db_site], [as_db_id], [as_type_code]) VALUES (4, 'BELMEMEX', 1, 4)
INSERT INTO [dbo].[ref_asset_type_options] ([belmemex_as_type_id], [drive]) VALUES (4, 0)
INSERT INTO [dbo].[ref_belmemex_asset_group] ([group_id], [belmemex_as_type_id]) VALUES (1, 4)
INSERT INTO [dbo].[ref_belmemex_section] ([ref_belmemex_as_sect_id], [belmemex_as_sect_name], [drive_enabled]) VALUES (4, 'Armature', 0), (5, 'Field', 0)
INSERT INTO [dbo].[ref_belmemex_as_sect_type] ([belmemex_as_sect_id], [belmemex_as_type_id], [ref_belmemex_as_sect_id], [ref_belmemex_as_sect_name], [drive_enabled]) VALUES (4, 4, 4, 'Armature', 0), (5, 4, 5, 'Field', 0)
INSERT INTO [dbo].[belmemex_test_location] ([test_loc_id], [belmemex_as_type_id], [belmemex_tech_class_id], [belmemex_as_sect_id], [has_drive], [excite_type]) VALUES (3, 4, 1, 4, 0, 0), (4, 4, 1, 5, 0, 0)
INSERT INTO [dbo].[belmemex_test_loc_items] ([Test_Loc_ID], [Test_Loc_Item_ID], [Test_Loc_Type_ID], [ordering_seq], [name], [display]) VALUES (3, 3, 0, -1, 'Motor Control Center', 1), (4, 4, 0, -1, 'Motor Control Center', 1)
GO
-- The MCE tests the code names (042 BelmemexTestTypes) not yet listed: bar-to-bar (1) on the DC motor's armature, the DC
-- standard test (7) on its armature and field, and the MCE auto test (17, the standard test and the PI in one run) on the
-- induction motor's stator.
INSERT INTO [dbo].[ref_belmemex_test_type] ([test_type_id], [test_name]) VALUES (1, 'Bar to Bar'), (7, 'DC Standard'), (17, 'MCE Auto')
INSERT INTO [dbo].[ref_belmemex_sect_test_type] ([belmemex_tech_class_id], [test_type_id], [belmemex_as_sect_Id], [test_ordering_seq], [section_ordering_seq], [belmemex_as_type_id]) VALUES (1, 17, 1, 5, 1, 1), (1, 7, 4, 1, 1, 4), (1, 1, 4, 2, 1, 4), (1, 7, 5, 1, 2, 4)
-- Their test set-up (039 StandardTest and FormComboTest read the voltage 15, ambient temperature 16 and charge time 17 of
-- the test on the section, BarToBarTest the span 20), each as the asset's value of the item (ts_asset_num_data); 039's
-- set-up panel (FormTestSelect) reads each item's list id, and offers the charge times of list 17 (60 s).
INSERT INTO [dbo].[ref_belmemex_ts_nc_type] ([ts_nc_id], [wv_ts_name], [ts_point_name], [ts_point_name_abbr], [rstat_type_code]) VALUES (16, 'Ambient Temperature', 'Ambient Temperature', 'C', 1), (17, 'Charge Time', 'Charge Time', 's', 1), (20, 'Span', 'Span', 'Bars', 1)
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (15, 5, 701, 1, 'BELMEMEX', 1, 1, 15, 1, 1, 0, 500, 1000), (16, 5, 702, 1, 'BELMEMEX', 1, 41, 16, 2, 1, 0, -40, 200), (17, 5, 703, 1, 'BELMEMEX', 1, 1, 17, 3, 1, 0, 1, 600), (15, 17, 704, 1, 'BELMEMEX', 1, 1, 15, 1, 1, 0, 500, 1000), (16, 17, 705, 1, 'BELMEMEX', 1, 41, 16, 2, 1, 0, -40, 200), (17, 17, 706, 1, 'BELMEMEX', 1, 1, 17, 3, 1, 0, 1, 600), (15, 9, 707, 1, 'BELMEMEX', 1, 1, 15, 1, 1, 0, 500, 1000), (15, 7, 708, 4, 'BELMEMEX', 1, 1, 15, 1, 4, 0, 500, 1000), (16, 7, 709, 4, 'BELMEMEX', 1, 41, 16, 2, 4, 0, -40, 200), (17, 7, 710, 4, 'BELMEMEX', 1, 1, 17, 3, 4, 0, 1, 600), (15, 7, 711, 5, 'BELMEMEX', 1, 1, 15, 1, 4, 0, 500, 1000), (16, 7, 712, 5, 'BELMEMEX', 1, 41, 16, 2, 4, 0, -40, 200), (17, 7, 713, 5, 'BELMEMEX', 1, 1, 17, 3, 4, 0, 1, 600), (20, 1, 714, 4, 'BELMEMEX', 1, 1, 20, 1, 4, 0, 1, 100)
INSERT INTO [dbo].[ref_belmemex_ts_list_values] ([ts_list_id], [ts_list_value], [ordering_seq], [ts_list_item_id], [ts_caption]) VALUES (17, '60', 1, 28, '60')
-- The low-limit shut-off of the resistance to ground (039 StandardTest and StandardTestForm read it, FormTestSelect offers
-- it, 025's Simple Test Setup dialogs through SimpleLowLimitShutoff) of the tests whose set-up dialogs show it, the AC
-- standard (5), PI (2) and step voltage (9) tests on the induction motor's stator, as ts 715-720: item 11 its flag (1 on,
-- 2 off; FormTestSelect's check box and SimpleLowLimitShutoff's label take its name) and 14 its limit in megohms (unit 4:
-- readings at or below it stop the test; FormTestSelect shows the unit's name beside it), from 0 to the PI's over-range at
-- 5000 V (50000 MOhm) with one decimal.
INSERT INTO [dbo].[ref_belmemex_ts_nc_type] ([ts_nc_id], [wv_ts_name], [ts_point_name], [ts_point_name_abbr], [rstat_type_code]) VALUES (11, 'Low Limit Shut-Off', 'Low Limit Shut-Off', 'LLS', 1), (14, 'Low Limit Shut-Off Value', 'Low Limit Shut-Off Value', 'MOhm', 1)
INSERT INTO [dbo].[eng_unit_type] ([eu_db_site], [eu_type_code], [eu_db_id], [ru_type_code], [name], [belmemex_eu_name_abbr]) VALUES ('BELMEMEX', 4, 1, 1, 'Megohms', 'MOhm')
INSERT INTO [dbo].[ref_belmemex_ts_setup] ([ts_nc_id], [test_type_id], [ts_id], [belmemex_as_sect_id], [eu_db_site], [eu_db_id], [eu_type_code], [ts_list_id], [ordering_seq], [belmemex_as_type_id], [decimal_point], [min_value], [max_value]) VALUES (11, 5, 715, 1, 'BELMEMEX', 1, 1, 11, 4, 1, 0, 1, 2), (14, 5, 716, 1, 'BELMEMEX', 1, 4, 14, 5, 1, 1, 0, 50000), (11, 2, 717, 1, 'BELMEMEX', 1, 1, 11, 2, 1, 0, 1, 2), (14, 2, 718, 1, 'BELMEMEX', 1, 4, 14, 3, 1, 1, 0, 50000), (11, 9, 719, 1, 'BELMEMEX', 1, 1, 11, 2, 1, 0, 1, 2), (14, 9, 720, 1, 'BELMEMEX', 1, 4, 14, 3, 1, 1, 0, 50000)
GO
-- The measurement locations of the MCE tests, by the measurement types ClsSaveMCEData fills (belmemex_mloc_type_id) and the
-- viewers, reports and fault zones read (039 MCEGraphing, RICData, PIData; 021 MCESummaryReport, PIDASummaryReport; 037
-- mLocTypeName): on the induction motor's stator each type's location has the type's id, but where that id is another test's
-- location (72, 91) or one type is both a result and a reading (the PI's 50, the RIC's 38/119/120/3/105, read by their
-- measurement type codes 46/48/47/49/191) the location is 1000 + the type; on the DC motor's armature 4000 + the type, on its
-- field 5000 + the type.
INSERT INTO [dbo].[ref_belmemex_meas_loc_type] ([belmemex_mloc_type_id], [belmemex_mloc_base_type_id]) VALUES (3, 3), (4, 4), (7, 7), (12, 12), (13, 13), (14, 14), (15, 15), (24, 24), (25, 25), (29, 29), (32, 32), (38, 38), (39, 39), (46, 46), (50, 50), (56, 56), (63, 63), (83, 83), (88, 88), (90, 90), (105, 105), (106, 106), (107, 107), (114, 114), (115, 115), (117, 117), (118, 118), (119, 119), (120, 120)
INSERT INTO [dbo].[ref_belmemex_mloc_base_type] ([belmemex_mloc_base_type_id], [belmemex_mloc_type_name]) VALUES (3, 'InductanceImbalance'), (4, 'ResistanceImbalance'), (7, 'AverageInductance'), (12, 'StepCurrent'), (13, 'ChargeTime'), (14, 'StepVoltage'), (15, 'RTG'), (24, 'DARatio'), (25, 'DeviationFactor'), (29, 'Res12'), (32, 'MeasurementFrequency'), (38, 'Ind12'), (39, 'MotorTemperature'), (46, 'CorrectedResistance'), (50, 'Resistance'), (56, 'PolarizationIndex'), (63, 'Span'), (83, 'StepIncrement'), (88, 'CTG'), (90, 'RICMaxAngle'), (105, 'RICAngle'), (106, 'BarNumber'), (107, 'BarResistance'), (114, 'Eccentricity'), (115, 'LIR'), (117, 'Res13'), (118, 'Res23'), (119, 'Ind13'), (120, 'Ind23'), (71, 'TestVoltage'), (89, 'TestDuration')
INSERT INTO [dbo].[meas_loc_type] ([ml_db_site], [ml_db_id], [ml_type_code]) VALUES ('BELMEMEX', 1, 3), ('BELMEMEX', 1, 4), ('BELMEMEX', 1, 7), ('BELMEMEX', 1, 12), ('BELMEMEX', 1, 13), ('BELMEMEX', 1, 14), ('BELMEMEX', 1, 15), ('BELMEMEX', 1, 24), ('BELMEMEX', 1, 25), ('BELMEMEX', 1, 29), ('BELMEMEX', 1, 32), ('BELMEMEX', 1, 38), ('BELMEMEX', 1, 39), ('BELMEMEX', 1, 46), ('BELMEMEX', 1, 50), ('BELMEMEX', 1, 56), ('BELMEMEX', 1, 63), ('BELMEMEX', 1, 83), ('BELMEMEX', 1, 88), ('BELMEMEX', 1, 90), ('BELMEMEX', 1, 105), ('BELMEMEX', 1, 106), ('BELMEMEX', 1, 107), ('BELMEMEX', 1, 114), ('BELMEMEX', 1, 115), ('BELMEMEX', 1, 117), ('BELMEMEX', 1, 118), ('BELMEMEX', 1, 119), ('BELMEMEX', 1, 120), ('BELMEMEX', 1, 71), ('BELMEMEX', 1, 89), ('BELMEMEX', 1, 191)
INSERT INTO [dbo].[ref_belmemex_meas_loc] ([belmemex_mloc_id], [belmemex_as_sect_id], [ml_type_code], [belmemex_mloc_type_id], [ml_db_site], [ml_db_id], [eu_db_site], [eu_db_id], [eu_type_code], [belmemex_ml_name]) VALUES (3, 1, 3, 3, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'InductanceImbalance'), (4, 1, 4, 4, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ResistanceImbalance'), (7, 1, 7, 7, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'AverageInductance'), (12, 1, 12, 12, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'StepCurrent'), (13, 1, 13, 13, 'BELMEMEX', 1, 'BELMEMEX', 1, 3, 'ChargeTime'), (14, 1, 14, 14, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'StepVoltage'), (15, 1, 15, 15, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RTG'), (24, 1, 24, 24, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'DARatio'), (25, 1, 25, 25, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'DeviationFactor'), (29, 1, 29, 29, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res12'), (32, 1, 32, 32, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MeasurementFrequency'), (38, 1, 38, 38, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind12'), (39, 1, 39, 39, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MotorTemperature'), (46, 1, 46, 46, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CorrectedResistance'), (50, 1, 50, 50, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Resistance'), (56, 1, 56, 56, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'PolarizationIndex'), (71, 1, 71, 71, 'BELMEMEX', 1, 'BELMEMEX', 1, 2, 'TestVoltage'), (83, 1, 83, 83, 'BELMEMEX', 1, 'BELMEMEX', 1, 2, 'StepIncrement'), (88, 1, 88, 88, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CTG'), (89, 1, 89, 89, 'BELMEMEX', 1, 'BELMEMEX', 1, 3, 'TestDuration'), (90, 1, 90, 90, 'BELMEMEX', 1, 'BELMEMEX', 1, 2, 'RICMaxAngle'), (114, 1, 114, 114, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Eccentricity'), (115, 1, 115, 115, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'LIR'), (117, 1, 117, 117, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res13'), (118, 1, 118, 118, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res23'), (119, 1, 119, 119, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind13'), (120, 1, 120, 120, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind23'), (1003, 1, 49, 3, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'InductanceImbalance'), (1038, 1, 46, 38, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind12'), (1050, 1, 50, 50, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Resistance'), (1072, 1, 72, 72, 'BELMEMEX', 1, 'BELMEMEX', 1, 2, 'StepEndVoltage'), (1091, 1, 91, 91, 'BELMEMEX', 1, 'BELMEMEX', 1, 2, 'RICIncrement'), (1105, 1, 191, 105, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RICAngle'), (1119, 1, 48, 119, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind13'), (1120, 1, 47, 120, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind23'), (4003, 4, 3, 3, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'InductanceImbalance'), (4004, 4, 4, 4, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ResistanceImbalance'), (4007, 4, 7, 7, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'AverageInductance'), (4013, 4, 13, 13, 'BELMEMEX', 1, 'BELMEMEX', 1, 3, 'ChargeTime'), (4015, 4, 15, 15, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RTG'), (4029, 4, 29, 29, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res12'), (4032, 4, 32, 32, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MeasurementFrequency'), (4038, 4, 38, 38, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind12'), (4039, 4, 39, 39, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MotorTemperature'), (4046, 4, 46, 46, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CorrectedResistance'), (4050, 4, 50, 50, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Resistance'), (4063, 4, 63, 63, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Span'), (4071, 4, 71, 71, 'BELMEMEX', 1, 'BELMEMEX', 1, 2, 'TestVoltage'), (4088, 4, 88, 88, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CTG'), (4106, 4, 106, 106, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'BarNumber'), (4107, 4, 107, 107, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'BarResistance'), (4117, 4, 117, 117, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res13'), (4118, 4, 118, 118, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res23'), (4119, 4, 119, 119, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind13'), (4120, 4, 120, 120, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind23'), (5003, 5, 3, 3, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'InductanceImbalance'), (5004, 5, 4, 4, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ResistanceImbalance'), (5007, 5, 7, 7, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'AverageInductance'), (5013, 5, 13, 13, 'BELMEMEX', 1, 'BELMEMEX', 1, 3, 'ChargeTime'), (5015, 5, 15, 15, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RTG'), (5029, 5, 29, 29, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res12'), (5032, 5, 32, 32, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MeasurementFrequency'), (5038, 5, 38, 38, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind12'), (5039, 5, 39, 39, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MotorTemperature'), (5046, 5, 46, 46, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CorrectedResistance'), (5050, 5, 50, 50, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Resistance'), (5071, 5, 71, 71, 'BELMEMEX', 1, 'BELMEMEX', 1, 2, 'TestVoltage'), (5088, 5, 88, 88, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CTG'), (5117, 5, 117, 117, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res13'), (5118, 5, 118, 118, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res23'), (5119, 5, 119, 119, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind13'), (5120, 5, 120, 120, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind23')
INSERT INTO [dbo].[ref_belmemex_test_mloc] ([belmemex_mloc_id], [belmemex_as_sect_id], [test_type_id], [ordering_seq], [mim_tech_id]) VALUES (50, 1, 5, 1, 8), (15, 1, 5, 2, 8), (88, 1, 5, 3, 8), (29, 1, 5, 4, 8), (117, 1, 5, 5, 8), (118, 1, 5, 6, 8), (38, 1, 5, 7, 8), (119, 1, 5, 8, 8), (120, 1, 5, 9, 8), (7, 1, 5, 10, 8), (4, 1, 5, 11, 8), (3, 1, 5, 12, 8), (46, 1, 5, 13, 8), (24, 1, 2, 1, 8), (56, 1, 2, 2, 8), (1050, 1, 2, 3, 1), (29, 1, 4, 1, 8), (117, 1, 4, 2, 8), (118, 1, 4, 3, 8), (25, 1, 4, 4, 8), (7, 1, 4, 5, 8), (115, 1, 4, 6, 8), (114, 1, 4, 7, 8), (1038, 1, 4, 8, 1), (1119, 1, 4, 9, 1), (1120, 1, 4, 10, 1), (1003, 1, 4, 11, 1), (1105, 1, 4, 12, 1), (14, 1, 9, 1, 1), (12, 1, 9, 2, 1), (4050, 4, 7, 1, 8), (4015, 4, 7, 2, 8), (4088, 4, 7, 3, 8), (4029, 4, 7, 4, 8), (4117, 4, 7, 5, 8), (4118, 4, 7, 6, 8), (4038, 4, 7, 7, 8), (4119, 4, 7, 8, 8), (4120, 4, 7, 9, 8), (4007, 4, 7, 10, 8), (4004, 4, 7, 11, 8), (4003, 4, 7, 12, 8), (4046, 4, 7, 13, 8), (5050, 5, 7, 1, 8), (5015, 5, 7, 2, 8), (5088, 5, 7, 3, 8), (5029, 5, 7, 4, 8), (5117, 5, 7, 5, 8), (5118, 5, 7, 6, 8), (5038, 5, 7, 7, 8), (5119, 5, 7, 8, 8), (5120, 5, 7, 9, 8), (5007, 5, 7, 10, 8), (5004, 5, 7, 11, 8), (5003, 5, 7, 12, 8), (5046, 5, 7, 13, 8), (4106, 4, 1, 1, 1), (4107, 4, 1, 2, 1)
INSERT INTO [dbo].[ref_belmemex_test_event_num_prop] ([belmemex_mloc_id], [ordering_seq], [belmemex_as_sect_id], [test_type_id]) VALUES (13, 1, 1, 5), (71, 2, 1, 5), (39, 3, 1, 5), (32, 4, 1, 5), (71, 1, 1, 2), (89, 2, 1, 2), (32, 1, 1, 4), (1091, 2, 1, 4), (90, 3, 1, 4), (71, 1, 1, 9), (1072, 2, 1, 9), (83, 3, 1, 9), (4013, 1, 4, 7), (4071, 2, 4, 7), (4039, 3, 4, 7), (4032, 4, 4, 7), (5013, 1, 5, 7), (5071, 2, 5, 7), (5039, 3, 5, 7), (5032, 4, 5, 7), (4063, 1, 4, 1)
GO
-- The PI's over-range (039 PIData/PIDataForm/MceTestDataStore, 023's MIT1020 import: the first row of PI type 56 at the
-- test voltage for the tester's phase-to-ground tech type, 4 P-series, 7 M-series, 6 MIT1020): 10 MOhm a volt; and the
-- status texts of the data statuses a test stores in place of a reading (ref_belmemex_exception by 039 DataStatus and
-- MceDataStatusValues: 1 stopped by the user, which the PI viewer shows for a PI stopped before its end, 2 over range, 3 not
-- done, 4 machine warning, 5 tripped).
INSERT INTO [dbo].[ref_belmemex_tech_mloc_range] ([belmemex_mloc_type_id], [belmemex_mloc_ovr_id], [belmemex_tech_class_id], [belmemex_tech_type_id], [ref_value], [ovr_value], [plot_value], [display], [display_color], [boundary]) VALUES (56, 1, 1, 4, '250', '2500', '2500', '>2500', '255,255,255', 'U'), (56, 1, 1, 4, '500', '5000', '5000', '>5000', '255,255,255', 'U'), (56, 1, 1, 4, '1000', '10000', '10000', '>10000', '255,255,255', 'U'), (56, 1, 1, 4, '2500', '25000', '25000', '>25000', '255,255,255', 'U'), (56, 1, 1, 4, '5000', '50000', '50000', '>50000', '255,255,255', 'U'), (56, 1, 1, 6, '250', '2500', '2500', '>2500', '255,255,255', 'U'), (56, 1, 1, 6, '500', '5000', '5000', '>5000', '255,255,255', 'U'), (56, 1, 1, 6, '1000', '10000', '10000', '>10000', '255,255,255', 'U'), (56, 1, 1, 6, '2500', '25000', '25000', '>25000', '255,255,255', 'U'), (56, 1, 1, 6, '5000', '50000', '50000', '>50000', '255,255,255', 'U'), (56, 1, 1, 7, '250', '2500', '2500', '>2500', '255,255,255', 'U'), (56, 1, 1, 7, '500', '5000', '5000', '>5000', '255,255,255', 'U'), (56, 1, 1, 7, '1000', '10000', '10000', '>10000', '255,255,255', 'U'), (56, 1, 1, 7, '2500', '25000', '25000', '>25000', '255,255,255', 'U'), (56, 1, 1, 7, '5000', '50000', '50000', '>50000', '255,255,255', 'U')
INSERT INTO [dbo].[ref_belmemex_exception] ([belmemex_exc_id], [display]) VALUES (1, 'User Cancelled'), (2, 'Over Range'), (3, 'Not Tested'), (4, 'Machine Warning'), (5, 'Tripped')
GO
-- The induction motor's MCE warning points besides the resistive imbalance (005 Manage Models, the asset's warning settings,
-- 037 CalcFaultZone's alert/alarm check through them): the phase resistance (29) of the standard test and the PI (56), each
-- settable from 0 to 100000 with two decimals; and the global warning rules of the MCE points (014 AlertAlarm rates a
-- reading by the global template's calc types, with the asset's values): phase resistance alarm above (calc type 5, no
-- value: the motor's own) and 5 / 10 % above its baseline (3, 7), resistive imbalance alert above 3 % and alarm above 5 %
-- (1, 5) and 20 / 50 % above its baseline (3, 7), PI alert below 2 and alarm below 1 (2, 6).
INSERT INTO [dbo].[ref_belmemex_aa_meas_loc] ([belmemex_as_sect_id], [belmemex_mloc_id], [belmemex_mloc_type_id], [min_value], [max_value], [decimal_point]) VALUES (1, 29, 29, 0, 100000, 2), (1, 56, 56, 0, 100000, 2)
INSERT INTO [dbo].[ref_belmemex_aa_mloc_grp] ([belmemex_as_sect_id], [belmemex_mloc_type_id], [ordering_seq]) VALUES (1, 29, 4), (1, 56, 5)
INSERT INTO [dbo].[aa_belmemex_global_mloc] ([belmemex_mloc_id], [severity_rank_id], [calc_type_id], [belmemex_as_sect_id], [belmemex_g_aa_id], [value], [lc_color_code], [rstat_type_code]) VALUES (29, 10, 5, 1, 1, NULL, '255,0,0', 1), (29, 5, 3, 1, 1, '5', '255,255,0', 1), (29, 10, 7, 1, 1, '10', '255,0,0', 1), (4, 5, 1, 1, 1, '3', '255,255,0', 1), (4, 10, 5, 1, 1, '5', '255,0,0', 1), (4, 5, 3, 1, 1, '20', '255,255,0', 1), (4, 10, 7, 1, 1, '50', '255,0,0', 1), (56, 5, 2, 1, 1, '2', '255,255,0', 1), (56, 10, 6, 1, 1, '1', '255,0,0', 1)
GO
-- The wound-rotor motor's standard test (5) on its stator (section 6) has the induction motor's measurements, at 6000 + the
-- type as the DC motor's armature and field have them at 4000 / 5000 + the type (the asset's measurement locations, the
-- warning points below). The global warning set of the DC motor (4) and the wound-rotor motor (3), keyed by the type's id
-- as the induction motor's (005 FormAddTemplate, Manage Warning Templates and Edit Template read getGlobalAATemplate by the
-- type's id and the type's row of getAAPDMAGlobalByAsTypeList), with the points of the induction motor that the type's
-- tests have, under its limits and rules: the resistive imbalance (4) and phase resistance (29) of the standard tests (the
-- DC standard test on the armature and field, the AC standard on the wound rotor's stator) and the voltage and current
-- imbalance (82, 19) of the DC power test on the armature; neither type has a PI test. The wound-rotor motor's type joins
-- the section lists by type (032 section_by_asset_type, Manage Warning Templates' tabs) as the other two types do.
INSERT INTO [dbo].[ref_belmemex_meas_loc] ([belmemex_mloc_id], [belmemex_as_sect_id], [ml_type_code], [belmemex_mloc_type_id], [ml_db_site], [ml_db_id], [eu_db_site], [eu_db_id], [eu_type_code], [belmemex_ml_name]) VALUES (6050, 6, 50, 50, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Resistance'), (6015, 6, 15, 15, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'RTG'), (6088, 6, 88, 88, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CTG'), (6029, 6, 29, 29, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res12'), (6117, 6, 117, 117, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res13'), (6118, 6, 118, 118, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Res23'), (6038, 6, 38, 38, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind12'), (6119, 6, 119, 119, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind13'), (6120, 6, 120, 120, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'Ind23'), (6007, 6, 7, 7, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'AverageInductance'), (6004, 6, 4, 4, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'ResistanceImbalance'), (6003, 6, 3, 3, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'InductanceImbalance'), (6046, 6, 46, 46, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'CorrectedResistance'), (6013, 6, 13, 13, 'BELMEMEX', 1, 'BELMEMEX', 1, 3, 'ChargeTime'), (6071, 6, 71, 71, 'BELMEMEX', 1, 'BELMEMEX', 1, 2, 'TestVoltage'), (6039, 6, 39, 39, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MotorTemperature'), (6032, 6, 32, 32, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, 'MeasurementFrequency')
INSERT INTO [dbo].[ref_belmemex_test_mloc] ([belmemex_mloc_id], [belmemex_as_sect_id], [test_type_id], [ordering_seq], [mim_tech_id]) VALUES (6050, 6, 5, 1, 8), (6015, 6, 5, 2, 8), (6088, 6, 5, 3, 8), (6029, 6, 5, 4, 8), (6117, 6, 5, 5, 8), (6118, 6, 5, 6, 8), (6038, 6, 5, 7, 8), (6119, 6, 5, 8, 8), (6120, 6, 5, 9, 8), (6007, 6, 5, 10, 8), (6004, 6, 5, 11, 8), (6003, 6, 5, 12, 8), (6046, 6, 5, 13, 8)
INSERT INTO [dbo].[ref_belmemex_test_event_num_prop] ([belmemex_mloc_id], [ordering_seq], [belmemex_as_sect_id], [test_type_id]) VALUES (6013, 1, 6, 5), (6071, 2, 6, 5), (6039, 3, 6, 5), (6032, 4, 6, 5)
INSERT INTO [dbo].[ref_belmemex_mim_as_type] ([belmemex_as_type_id], [as_type_code], [as_db_id], [as_db_site]) VALUES (3, 3, 1, 'BELMEMEX')
INSERT INTO [dbo].[aa_belmemex_global] ([belmemex_g_aa_id], [belmemex_as_type_id], [by_agent_uuid], [rstat_type_code]) VALUES (3, 3, '00000000-0000-0000-0000-000000000001', 1), (4, 4, '00000000-0000-0000-0000-000000000001', 1)
INSERT INTO [dbo].[ref_belmemex_aa_meas_loc] ([belmemex_as_sect_id], [belmemex_mloc_id], [belmemex_mloc_type_id], [min_value], [max_value], [decimal_point]) VALUES (6, 6004, 4, 0, 100, 2), (6, 6029, 29, 0, 100000, 2), (4, 40082, 82, 0, 100, 2), (4, 40019, 19, 0, 100, 2), (4, 4004, 4, 0, 100, 2), (4, 4029, 29, 0, 100000, 2), (5, 5004, 4, 0, 100, 2), (5, 5029, 29, 0, 100000, 2)
INSERT INTO [dbo].[ref_belmemex_aa_mloc_grp] ([belmemex_as_sect_id], [belmemex_mloc_type_id], [ordering_seq]) VALUES (6, 4, 3), (6, 29, 4), (4, 82, 1), (4, 19, 2), (4, 4, 3), (4, 29, 4), (5, 4, 3), (5, 29, 4)
INSERT INTO [dbo].[aa_belmemex_global_mloc] ([belmemex_mloc_id], [severity_rank_id], [calc_type_id], [belmemex_as_sect_id], [belmemex_g_aa_id], [value], [lc_color_code], [rstat_type_code]) VALUES (6004, 5, 1, 6, 3, '3', '255,255,0', 1), (6004, 10, 5, 6, 3, '5', '255,0,0', 1), (6004, 5, 3, 6, 3, '20', '255,255,0', 1), (6004, 10, 7, 6, 3, '50', '255,0,0', 1), (6029, 10, 5, 6, 3, NULL, '255,0,0', 1), (6029, 5, 3, 6, 3, '5', '255,255,0', 1), (6029, 10, 7, 6, 3, '10', '255,0,0', 1), (40082, 5, 1, 4, 4, '2', '255,255,0', 1), (40082, 10, 5, 4, 4, '3', '255,0,0', 1), (40019, 5, 1, 4, 4, '10', '255,255,0', 1), (40019, 10, 5, 4, 4, '15', '255,0,0', 1), (4004, 5, 1, 4, 4, '3', '255,255,0', 1), (4004, 10, 5, 4, 4, '5', '255,0,0', 1), (4004, 5, 3, 4, 4, '20', '255,255,0', 1), (4004, 10, 7, 4, 4, '50', '255,0,0', 1), (4029, 10, 5, 4, 4, NULL, '255,0,0', 1), (4029, 5, 3, 4, 4, '5', '255,255,0', 1), (4029, 10, 7, 4, 4, '10', '255,0,0', 1), (5004, 5, 1, 5, 4, '3', '255,255,0', 1), (5004, 10, 5, 5, 4, '5', '255,0,0', 1), (5004, 5, 3, 5, 4, '20', '255,255,0', 1), (5004, 10, 7, 5, 4, '50', '255,0,0', 1), (5029, 10, 5, 5, 4, NULL, '255,0,0', 1), (5029, 5, 3, 5, 4, '5', '255,255,0', 1), (5029, 10, 7, 5, 4, '10', '255,0,0', 1)
GO
-- The global test set-up of each asset type (ts_belmemex_global, its id the type's: 005 FormAddAsset and FormAddModel,
-- 023's import read getTestSetupBelmeMexGlobal by the type's id), whose values a new asset or model takes as its own
-- (ts_asset_num_data): each set-up item above at its list's first value or its plainest (line and DC line frequency 60 Hz,
-- CT and PT 1, the lists' 0 choices, trigger factor and pre-trigger 1, capture length 15 s, test voltage 500 V), the ambient
-- temperature 40 C and charge time 60 s 039's test windows take where the asset has none (the MCE auto test's 300 s: its
-- standard test with a PI, which 039 StandardTest runs from 300 s on), the low-limit shut-off off (2) at 1.5 MOhm, as 039's
-- StandardTest takes them where the asset has none, the bar-to-bar span 12 bars (as BarToBarTest's grid counts it).
INSERT INTO [dbo].[ts_belmemex_global] ([belmemex_g_ts_id], [belmemex_as_type_id], [by_agent_uuid]) VALUES (3, 3, '00000000-0000-0000-0000-000000000001'), (4, 4, '00000000-0000-0000-0000-000000000001')
INSERT INTO [dbo].[ts_belmemex_global_num_data] ([belmemex_g_ts_id], [ts_id], [data_value]) VALUES (1, 1, 500), (1, 2, 60), (1, 3, 1), (1, 4, 1), (1, 5, 0), (1, 6, 0), (1, 7, 0), (1, 8, 0), (1, 9, 60), (1, 10, 1), (1, 11, 1), (1, 12, 0), (1, 13, 0), (1, 14, 0), (1, 15, 0), (1, 16, 60), (1, 17, 1), (1, 18, 60), (1, 19, 1), (1, 20, 60), (1, 21, 1), (1, 22, 60), (1, 23, 1), (1, 24, 60), (1, 25, 1), (1, 26, 60), (1, 27, 1), (1, 28, 1), (1, 29, 15), (1, 30, 60), (1, 32, 60), (1, 33, 60), (1, 34, 1), (1, 35, 0), (1, 36, 1), (1, 37, 0), (1, 38, 15), (1, 39, 1), (1, 40, 1), (1, 41, 0), (1, 42, 0), (1, 43, 1), (1, 44, 0), (1, 45, 1), (1, 46, 1), (1, 47, 0), (1, 48, 0), (1, 50, 60), (1, 701, 500), (1, 702, 40), (1, 703, 60), (1, 704, 500), (1, 705, 40), (1, 706, 300), (1, 707, 500), (1, 715, 2), (1, 716, 1.5), (1, 717, 2), (1, 718, 1.5), (1, 719, 2), (1, 720, 1.5), (3, 31, 60), (4, 708, 500), (4, 709, 40), (4, 710, 60), (4, 711, 500), (4, 712, 40), (4, 713, 60), (4, 714, 12)
GO
-- The named values of the message characteristics (q_belmemex_msg_value_list: msg_value_id the ordering_seq, msg_value the
-- data_value), by which the Message Center shows a diagnostic note's section and test (043 FormNotes.GetDynamicDisplay, 025
-- MessageCenter): 1 the sections by belmemex_as_sect_id and 2 the test types by test_type_id, named as the compose window
-- offers them (FormCompose: q_belmemex_section_by_asset_id, q_belmemex_test_type_by_asset_section).
INSERT INTO [dbo].[ref_belmemex_msg_values] ([belmemex_msg_nc_type_id], [data_value], [ordering_seq]) SELECT 1, [ref_belmemex_section].[belmemex_as_sect_name], [ref_belmemex_as_sect_type].[belmemex_as_sect_id] FROM [dbo].[ref_belmemex_as_sect_type] INNER JOIN [dbo].[ref_belmemex_section] ON [ref_belmemex_as_sect_type].[ref_belmemex_as_sect_id] = [ref_belmemex_section].[ref_belmemex_as_sect_id]
INSERT INTO [dbo].[ref_belmemex_msg_values] ([belmemex_msg_nc_type_id], [data_value], [ordering_seq]) SELECT 2, [test_name], [test_type_id] FROM [dbo].[ref_belmemex_test_type]
GO
