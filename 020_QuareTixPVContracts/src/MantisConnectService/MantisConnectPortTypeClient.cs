#pragma warning disable 1591

namespace QuareTix.PV.Contracts.MantisConnectService {
    using System.Diagnostics;
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class MantisConnectPortTypeClient : System.ServiceModel.ClientBase<MantisConnectPortType>, MantisConnectPortType {
        
        public MantisConnectPortTypeClient() {
        }
        
        public MantisConnectPortTypeClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public MantisConnectPortTypeClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public MantisConnectPortTypeClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public MantisConnectPortTypeClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_version() {
            return base.Channel.mc_version();
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_status(string username, string password) {
            return base.Channel.mc_enum_status(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_priorities(string username, string password) {
            return base.Channel.mc_enum_priorities(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_severities(string username, string password) {
            return base.Channel.mc_enum_severities(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_reproducibilities(string username, string password) {
            return base.Channel.mc_enum_reproducibilities(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_projections(string username, string password) {
            return base.Channel.mc_enum_projections(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_etas(string username, string password) {
            return base.Channel.mc_enum_etas(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_resolutions(string username, string password) {
            return base.Channel.mc_enum_resolutions(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_access_levels(string username, string password) {
            return base.Channel.mc_enum_access_levels(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_project_status(string username, string password) {
            return base.Channel.mc_enum_project_status(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_project_view_states(string username, string password) {
            return base.Channel.mc_enum_project_view_states(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_view_states(string username, string password) {
            return base.Channel.mc_enum_view_states(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ObjectRef[] mc_enum_custom_field_types(string username, string password) {
            return base.Channel.mc_enum_custom_field_types(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_enum_get(string username, string password, string enumeration) {
            return base.Channel.mc_enum_get(username, password, enumeration);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool mc_issue_exists(string username, string password, string issue_id) {
            return base.Channel.mc_issue_exists(username, password, issue_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public IssueData mc_issue_get(string username, string password, string issue_id) {
            return base.Channel.mc_issue_get(username, password, issue_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_issue_get_biggest_id(string username, string password, string project_id) {
            return base.Channel.mc_issue_get_biggest_id(username, password, project_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_issue_get_id_from_summary(string username, string password, string summary) {
            return base.Channel.mc_issue_get_id_from_summary(username, password, summary);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_issue_add(string username, string password, IssueData issue) {
            return base.Channel.mc_issue_add(username, password, issue);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool mc_issue_update(string username, string password, string issueId, IssueData issue) {
            return base.Channel.mc_issue_update(username, password, issueId, issue);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool mc_issue_delete(string username, string password, string issue_id) {
            return base.Channel.mc_issue_delete(username, password, issue_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_issue_note_add(string username, string password, string issue_id, IssueNoteData note) {
            return base.Channel.mc_issue_note_add(username, password, issue_id, note);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool mc_issue_note_delete(string username, string password, string issue_note_id) {
            return base.Channel.mc_issue_note_delete(username, password, issue_note_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_issue_relationship_add(string username, string password, string issue_id, RelationshipData relationship) {
            return base.Channel.mc_issue_relationship_add(username, password, issue_id, relationship);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool mc_issue_relationship_delete(string username, string password, string issue_id, string relationship_id) {
            return base.Channel.mc_issue_relationship_delete(username, password, issue_id, relationship_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_issue_attachment_add(string username, string password, string issue_id, string name, string file_type, byte[] content) {
            return base.Channel.mc_issue_attachment_add(username, password, issue_id, name, file_type, content);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool mc_issue_attachment_delete(string username, string password, string issue_attachment_id) {
            return base.Channel.mc_issue_attachment_delete(username, password, issue_attachment_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public byte[] mc_issue_attachment_get(string username, string password, string issue_attachment_id) {
            return base.Channel.mc_issue_attachment_get(username, password, issue_attachment_id);
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_project_add(string username, string password, ProjectData project) {
            return base.Channel.mc_project_add(username, password, project);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool mc_project_delete(string username, string password, string project_id) {
            return base.Channel.mc_project_delete(username, password, project_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public IssueData[] mc_project_get_issues(string username, string password, string project_id, string page_number, string per_page) {
            return base.Channel.mc_project_get_issues(username, password, project_id, page_number, per_page);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public IssueHeaderData[] mc_project_get_issue_headers(string username, string password, string project_id, string page_number, string per_page) {
            return base.Channel.mc_project_get_issue_headers(username, password, project_id, page_number, per_page);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public AccountData[] mc_project_get_users(string username, string password, string project_id, string access) {
            return base.Channel.mc_project_get_users(username, password, project_id, access);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ProjectData[] mc_projects_get_user_accessible(string username, string password) {
            return base.Channel.mc_projects_get_user_accessible(username, password);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string[] mc_project_get_categories(string username, string password, string project_id) {
            return base.Channel.mc_project_get_categories(username, password, project_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ProjectVersionData[] mc_project_get_versions(string username, string password, string project_id) {
            return base.Channel.mc_project_get_versions(username, password, project_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_project_version_add(string username, string password, ProjectVersionData version) {
            return base.Channel.mc_project_version_add(username, password, version);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool mc_project_version_update(string username, string password, string version_id, ProjectVersionData version) {
            return base.Channel.mc_project_version_update(username, password, version_id, version);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool mc_project_version_delete(string username, string password, string version_id) {
            return base.Channel.mc_project_version_delete(username, password, version_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ProjectVersionData[] mc_project_get_released_versions(string username, string password, string project_id) {
            return base.Channel.mc_project_get_released_versions(username, password, project_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ProjectVersionData[] mc_project_get_unreleased_versions(string username, string password, string project_id) {
            return base.Channel.mc_project_get_unreleased_versions(username, password, project_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ProjectAttachmentData[] mc_project_get_attachments(string username, string password, string project_id) {
            return base.Channel.mc_project_get_attachments(username, password, project_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public CustomFieldDefinitionData[] mc_project_get_custom_fields(string username, string password, string project_id) {
            return base.Channel.mc_project_get_custom_fields(username, password, project_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public byte[] mc_project_attachment_get(string username, string password, string project_attachment_id) {
            return base.Channel.mc_project_attachment_get(username, password, project_attachment_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_project_attachment_add(string username, string password, string project_id, string name, string title, string description, string file_type, byte[] content) {
            return base.Channel.mc_project_attachment_add(username, password, project_id, name, title, description, file_type, content);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool mc_project_attachment_delete(string username, string password, string project_attachment_id) {
            return base.Channel.mc_project_attachment_delete(username, password, project_attachment_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public FilterData[] mc_filter_get(string username, string password, string project_id) {
            return base.Channel.mc_filter_get(username, password, project_id);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public IssueData[] mc_filter_get_issues(string username, string password, string project_id, string filter_id, string page_number, string per_page) {
            return base.Channel.mc_filter_get_issues(username, password, project_id, filter_id, page_number, per_page);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public IssueHeaderData[] mc_filter_get_issue_headers(string username, string password, string project_id, string filter_id, string page_number, string per_page) {
            return base.Channel.mc_filter_get_issue_headers(username, password, project_id, filter_id, page_number, per_page);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public string mc_config_get_string(string username, string password, string config_var) {
            return base.Channel.mc_config_get_string(username, password, config_var);
        }
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool mc_issue_checkin(string username, string password, string issue_id, string comment, bool @fixed) {
            return base.Channel.mc_issue_checkin(username, password, issue_id, comment, @fixed);
        }
    }
}

#pragma warning restore 1591
