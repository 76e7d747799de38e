namespace TelviRex.Services.UserAndRole {
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="UserAndRole", Namespace="urn:schemas-dranetia-com:service:UserAndRole:1")]
    public class UserAndRole : RenvetecProxyBase {
        
        private System.Threading.SendOrPostCallback UserLoginOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserLoginByDbIdOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserLogoutOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserGetAllOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserCreateOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserModifyOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserPswdSetOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserPswdDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserHasAccessOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserAttrGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserAttrGetAllOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserAttrSetOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserAttrDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserGetRolesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllUserInARoleOperationCompleted;
        
        private System.Threading.SendOrPostCallback RoleUserAddOperationCompleted;
        
        private System.Threading.SendOrPostCallback RoleUserDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback RolePermIsDefinedOperationCompleted;
        
        private System.Threading.SendOrPostCallback RolePermGetAllOperationCompleted;
        
        private System.Threading.SendOrPostCallback RoleGetAllOperationCompleted;
        
        private System.Threading.SendOrPostCallback RoleCreateOperationCompleted;
        
        private System.Threading.SendOrPostCallback RoleModifyOperationCompleted;
        
        private System.Threading.SendOrPostCallback RoleDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback RoleAttrGetAllOperationCompleted;
        
        private System.Threading.SendOrPostCallback RoleAttrGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback RoleAttrSetOperationCompleted;
        
        private System.Threading.SendOrPostCallback RoleAttrDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback UserPermGetAllOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermCreateOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermSetOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermModifyOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermTokenGetAllOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermTokenIsDefinedOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermTokenDefineOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermTokenDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermTokenSetGetAllOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermTokenSetsByTokenFilterOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermTokenSetDefineOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermTokenSetIsDefinedOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermTokenSetModifyOperationCompleted;
        
        private System.Threading.SendOrPostCallback PermTokenSetDeleteOperationCompleted;
    
        public UserAndRole(string hostName, int port, uint channelNumber) : base(hostName, port, channelNumber) { }
        protected override string GetServiceName() {
            return "UserAndRole";
        }


        private const string UCN = "uuid:30def22f-6bf5-4fac-81be-dd9b13fa1f35";
        private const int userId = 0;
        private const int smPort = 60001;
        
        public evHeader myHeader;

        public UserAndRole(string hostName) : this(hostName, smPort, 1) 
        {
            myHeader = new evHeader();
            myHeader.UCN = UCN;
            myHeader.userID = userId;
        }

        /// <returns>base-64 encoded password stream</returns>
        public static string EncodeTo64(string toEncode)
        {
            byte[] toEncodeAsBytes = System.Text.Encoding.ASCII.GetBytes(toEncode);
            string returnValue = System.Convert.ToBase64String(toEncodeAsBytes);
            return returnValue;
        }

        public int user_login(string user, string passwd)
        {
            User u = new User();
            u.name = user;
            Pswd p = new Pswd();
            p.type = PASSWORDTYPES.Item1; 
            p.data = EncodeTo64(passwd);
            return UserLogin(u, p);
        }
        public int user_create(string user, string passwd, int roleDbId)
        {
            User u = new User();
            u.name = user;
            Pswd p = new Pswd();
            p.type = PASSWORDTYPES.Item1;
            p.data = EncodeTo64(passwd);
            return UserCreate(u, p, roleDbId);
        }
        public int user_login_pin(string user, string pin)
        {
            User u = new User();
            u.name = user;
            Pswd p = new Pswd();
            p.type = PASSWORDTYPES.Item2; 
            p.data = EncodeTo64(pin);
            return UserLogin(u, p);
        }
        public string convert_to_pin(string s)
        {
            string u = s.ToUpper();
            string result = "";
            foreach (char c in u)
            {
                if (c >= '0' && c <= '9')
                    result = result + c;
                if (c >= 'A' && c <= 'C')
                    result = result + "2";
                if (c >= 'D' && c <= 'F')
                    result = result + "3";
                if (c >= 'G' && c <= 'I')
                    result = result + "4";
                if (c >= 'J' && c <= 'L')
                    result = result + "5";
                if (c >= 'M' && c <= 'O')
                    result = result + "6";
                if (c >= 'P' && c <= 'S')
                    result = result + "7";
                if (c >= 'T' && c <= 'V')
                    result = result + "8";
                if (c >= 'W' && c <= 'Z')
                    result = result + "9";
            }
            return result;
        }
        public void user_pswd_to_pin(string user, string passwd)
        {
            User u = new User();
            u.name = user;
            Pswd p = new Pswd();
            p.type = PASSWORDTYPES.Item1;
            p.data = EncodeTo64(passwd);
            Pswd np = new Pswd();
            np.type = PASSWORDTYPES.Item2;
            np.data = EncodeTo64(convert_to_pin(passwd));
            UserPswdSet(u, p, np);
        }
        public void user_pswd_set(string user, string oldPasswd, string newPasswd)
        {
            User u = new User();
            u.name = user;
            Pswd p = new Pswd();
            p.type = PASSWORDTYPES.Item1;
            p.data = EncodeTo64(oldPasswd);
            Pswd np = new Pswd();
            np.type = PASSWORDTYPES.Item1;
            np.data = EncodeTo64(newPasswd);
            UserPswdSet(u, p, np);
        }

        public Attrs[] get_all_attrs(User theUser)
        {
            return null;
        }

        public UserAndRole() {
            this.Url = "http://localhost:49152/control/UserAndRole-1";
        }
        
        public event UserLoginCompletedEventHandler UserLoginCompleted;
        
        public event UserLoginByDbIdCompletedEventHandler UserLoginByDbIdCompleted;
        
        public event UserLogoutCompletedEventHandler UserLogoutCompleted;
        
        public event UserGetAllCompletedEventHandler UserGetAllCompleted;
        
        public event UserCreateCompletedEventHandler UserCreateCompleted;
        
        public event UserModifyCompletedEventHandler UserModifyCompleted;
        
        public event UserDeleteCompletedEventHandler UserDeleteCompleted;
        
        public event UserPswdSetCompletedEventHandler UserPswdSetCompleted;
        
        public event UserPswdDeleteCompletedEventHandler UserPswdDeleteCompleted;
        
        public event UserHasAccessCompletedEventHandler UserHasAccessCompleted;
        
        public event UserAttrGetCompletedEventHandler UserAttrGetCompleted;
        
        public event UserAttrGetAllCompletedEventHandler UserAttrGetAllCompleted;
        
        public event UserAttrSetCompletedEventHandler UserAttrSetCompleted;
        
        public event UserAttrDeleteCompletedEventHandler UserAttrDeleteCompleted;
        
        public event UserGetRolesCompletedEventHandler UserGetRolesCompleted;

        public event GetAllUserInARoleCompletedEventHandler GetAllUserInARoleCompleted;
        
        public event RoleUserAddCompletedEventHandler RoleUserAddCompleted;
        
        public event RoleUserDeleteCompletedEventHandler RoleUserDeleteCompleted;
        
        public event RolePermIsDefinedCompletedEventHandler RolePermIsDefinedCompleted;
        
        public event RolePermGetAllCompletedEventHandler RolePermGetAllCompleted;
        
        public event RoleGetAllCompletedEventHandler RoleGetAllCompleted;
        
        public event RoleCreateCompletedEventHandler RoleCreateCompleted;
        
        public event RoleModifyCompletedEventHandler RoleModifyCompleted;
        
        public event RoleDeleteCompletedEventHandler RoleDeleteCompleted;
        
        public event RoleAttrGetAllCompletedEventHandler RoleAttrGetAllCompleted;
        
        public event RoleAttrGetCompletedEventHandler RoleAttrGetCompleted;
        
        public event RoleAttrSetCompletedEventHandler RoleAttrSetCompleted;
        
        public event RoleAttrDeleteCompletedEventHandler RoleAttrDeleteCompleted;
        
        public event UserPermGetAllCompletedEventHandler UserPermGetAllCompleted;
        
        public event PermCreateCompletedEventHandler PermCreateCompleted;
        
        public event PermSetCompletedEventHandler PermSetCompleted;
        
        public event PermModifyCompletedEventHandler PermModifyCompleted;
        
        public event PermDeleteCompletedEventHandler PermDeleteCompleted;

        public event PermTokenGetAllCompletedEventHandler PermTokenGetAllCompleted;

        public event PermTokenIsDefinedCompletedEventHandler PermTokenIsDefinedCompleted;
        
        public event PermTokenDefineCompletedEventHandler PermTokenDefineCompleted;
        
        public event PermTokenDeleteCompletedEventHandler PermTokenDeleteCompleted;
        
        public event PermTokenSetGetAllCompletedEventHandler PermTokenSetGetAllCompleted;
        
        public event PermTokenSetsByTokenFilterCompletedEventHandler PermTokenSetsByTokenFilterCompleted;
        
        public event PermTokenSetDefineCompletedEventHandler PermTokenSetDefineCompleted;
        
        public event PermTokenSetIsDefinedCompletedEventHandler PermTokenSetIsDefinedCompleted;

        public event PermTokenSetModifyCompletedEventHandler PermTokenSetModifyCompleted;
        
        public event PermTokenSetDeleteCompletedEventHandler PermTokenSetDeleteCompleted;
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserLogin", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("loginId", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public int UserLogin([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Pswd pswd) {
            object[] results = this.Invoke("UserLogin", new object[] {
                        user,
                        pswd});
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginUserLogin(User user, Pswd pswd, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserLogin", new object[] {
                        user,
                        pswd}, callback, asyncState);
        }
        
        public int EndUserLogin(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void UserLoginAsync(User user, Pswd pswd) {
            this.UserLoginAsync(user, pswd, null);
        }
        
        public void UserLoginAsync(User user, Pswd pswd, object userState) {
            if ((this.UserLoginOperationCompleted == null)) {
                this.UserLoginOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserLoginOperationCompleted);
            }
            this.InvokeAsync("UserLogin", new object[] {
                        user,
                        pswd}, this.UserLoginOperationCompleted, userState);
        }
        
        private void OnUserLoginOperationCompleted(object arg) {
            if ((this.UserLoginCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserLoginCompleted(this, new UserLoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserLoginByDbId", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("loginId", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public int UserLoginByDbId([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int dbId) {
            object[] results = this.Invoke("UserLoginByDbId", new object[] {
                        dbId});
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginUserLoginByDbId(int dbId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserLoginByDbId", new object[] {
                        dbId}, callback, asyncState);
        }

        public int EndUserLoginByDbId(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }

        public void UserLoginByDbIdAsync(int dbId) {
            this.UserLoginByDbIdAsync(dbId, null);
        }

        public void UserLoginByDbIdAsync(int dbId, object userState) {
            if ((this.UserLoginByDbIdOperationCompleted == null)) {
                this.UserLoginByDbIdOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserLoginByDbIdOperationCompleted);
            }
            this.InvokeAsync("UserLoginByDbId", new object[] {
                        dbId}, this.UserLoginByDbIdOperationCompleted, userState);
        }
        
        private void OnUserLoginByDbIdOperationCompleted(object arg) {
            if ((this.UserLoginByDbIdCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserLoginByDbIdCompleted(this, new UserLoginByDbIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserLogout", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public void UserLogout([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int loginId) {
            this.Invoke("UserLogout", new object[] {
                        loginId});
        }
        
        public System.IAsyncResult BeginUserLogout(int loginId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserLogout", new object[] {
                        loginId}, callback, asyncState);
        }
        
        public void EndUserLogout(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void UserLogoutAsync(int loginId) {
            this.UserLogoutAsync(loginId, null);
        }
        
        public void UserLogoutAsync(int loginId, object userState) {
            if ((this.UserLogoutOperationCompleted == null)) {
                this.UserLogoutOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserLogoutOperationCompleted);
            }
            this.InvokeAsync("UserLogout", new object[] {
                        loginId}, this.UserLogoutOperationCompleted, userState);
        }
        
        private void OnUserLogoutOperationCompleted(object arg) {
            if ((this.UserLogoutCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserLogoutCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserGetAll", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public UsrPageItem[] UserGetAll([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("UserGetAll", new object[] {
                        pageReq});
            return ((UsrPageItem[])(results[0]));
        }
        
        public System.IAsyncResult BeginUserGetAll(string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserGetAll", new object[] {
                        pageReq}, callback, asyncState);
        }
        
        public UsrPageItem[] EndUserGetAll(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((UsrPageItem[])(results[0]));
        }
        
        public void UserGetAllAsync(string pageReq) {
            this.UserGetAllAsync(pageReq, null);
        }
        
        public void UserGetAllAsync(string pageReq, object userState) {
            if ((this.UserGetAllOperationCompleted == null)) {
                this.UserGetAllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserGetAllOperationCompleted);
            }
            this.InvokeAsync("UserGetAll", new object[] {
                        pageReq}, this.UserGetAllOperationCompleted, userState);
        }
        
        private void OnUserGetAllOperationCompleted(object arg) {
            if ((this.UserGetAllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserGetAllCompleted(this, new UserGetAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserCreate", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("userDbId", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public int UserCreate([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Pswd pswd, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int roleDbId) {
            object[] results = this.Invoke("UserCreate", new object[] {
                        user,
                        pswd,
                        roleDbId});
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginUserCreate(User user, Pswd pswd, int roleDbId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserCreate", new object[] {
                        user,
                        pswd,
                        roleDbId}, callback, asyncState);
        }
        
        public int EndUserCreate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void UserCreateAsync(User user, Pswd pswd, int roleDbId) {
            this.UserCreateAsync(user, pswd, roleDbId, null);
        }
        
        public void UserCreateAsync(User user, Pswd pswd, int roleDbId, object userState) {
            if ((this.UserCreateOperationCompleted == null)) {
                this.UserCreateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserCreateOperationCompleted);
            }
            this.InvokeAsync("UserCreate", new object[] {
                        user,
                        pswd,
                        roleDbId}, this.UserCreateOperationCompleted, userState);
        }
        
        private void OnUserCreateOperationCompleted(object arg) {
            if ((this.UserCreateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserCreateCompleted(this, new UserCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserModify", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("userNew", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public User UserModify([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user) {
            object[] results = this.Invoke("UserModify", new object[] {
                        user});
            return ((User)(results[0]));
        }
        
        public System.IAsyncResult BeginUserModify(User user, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserModify", new object[] {
                        user}, callback, asyncState);
        }
        
        public User EndUserModify(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((User)(results[0]));
        }
        
        public void UserModifyAsync(User user) {
            this.UserModifyAsync(user, null);
        }
        
        public void UserModifyAsync(User user, object userState) {
            if ((this.UserModifyOperationCompleted == null)) {
                this.UserModifyOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserModifyOperationCompleted);
            }
            this.InvokeAsync("UserModify", new object[] {
                        user}, this.UserModifyOperationCompleted, userState);
        }
        
        private void OnUserModifyOperationCompleted(object arg) {
            if ((this.UserModifyCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserModifyCompleted(this, new UserModifyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserDelete", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string UserDelete([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user) {
            object[] results = this.Invoke("UserDelete", new object[] {
                        user});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginUserDelete(User user, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserDelete", new object[] {
                        user}, callback, asyncState);
        }
        
        public string EndUserDelete(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void UserDeleteAsync(User user) {
            this.UserDeleteAsync(user, null);
        }
        
        public void UserDeleteAsync(User user, object userState) {
            if ((this.UserDeleteOperationCompleted == null)) {
                this.UserDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserDeleteOperationCompleted);
            }
            this.InvokeAsync("UserDelete", new object[] {
                        user}, this.UserDeleteOperationCompleted, userState);
        }
        
        private void OnUserDeleteOperationCompleted(object arg) {
            if ((this.UserDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserDeleteCompleted(this, new UserDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserPswdSet", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string UserPswdSet([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Pswd pswd, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Pswd pswdNew) {
            object[] results = this.Invoke("UserPswdSet", new object[] {
                        user,
                        pswd,
                        pswdNew});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginUserPswdSet(User user, Pswd pswd, Pswd pswdNew, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserPswdSet", new object[] {
                        user,
                        pswd,
                        pswdNew}, callback, asyncState);
        }
        
        public string EndUserPswdSet(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void UserPswdSetAsync(User user, Pswd pswd, Pswd pswdNew) {
            this.UserPswdSetAsync(user, pswd, pswdNew, null);
        }
        
        public void UserPswdSetAsync(User user, Pswd pswd, Pswd pswdNew, object userState) {
            if ((this.UserPswdSetOperationCompleted == null)) {
                this.UserPswdSetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserPswdSetOperationCompleted);
            }
            this.InvokeAsync("UserPswdSet", new object[] {
                        user,
                        pswd,
                        pswdNew}, this.UserPswdSetOperationCompleted, userState);
        }
        
        private void OnUserPswdSetOperationCompleted(object arg) {
            if ((this.UserPswdSetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserPswdSetCompleted(this, new UserPswdSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserPswdDelete", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string UserPswdDelete([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Pswd pswd, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Pswd pswdToDelete) {
            object[] results = this.Invoke("UserPswdDelete", new object[] {
                        user,
                        pswd,
                        pswdToDelete});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginUserPswdDelete(User user, Pswd pswd, Pswd pswdToDelete, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserPswdDelete", new object[] {
                        user,
                        pswd,
                        pswdToDelete}, callback, asyncState);
        }
        
        public string EndUserPswdDelete(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void UserPswdDeleteAsync(User user, Pswd pswd, Pswd pswdToDelete) {
            this.UserPswdDeleteAsync(user, pswd, pswdToDelete, null);
        }
        
        public void UserPswdDeleteAsync(User user, Pswd pswd, Pswd pswdToDelete, object userState) {
            if ((this.UserPswdDeleteOperationCompleted == null)) {
                this.UserPswdDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserPswdDeleteOperationCompleted);
            }
            this.InvokeAsync("UserPswdDelete", new object[] {
                        user,
                        pswd,
                        pswdToDelete}, this.UserPswdDeleteOperationCompleted, userState);
        }
        
        private void OnUserPswdDeleteOperationCompleted(object arg) {
            if ((this.UserPswdDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserPswdDeleteCompleted(this, new UserPswdDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserHasAccess", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("priority", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public int UserHasAccess([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int loginId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] AttrContext attrContext, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] PermToken permToken) {
            object[] results = this.Invoke("UserHasAccess", new object[] {
                        loginId,
                        attrContext,
                        permToken});
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginUserHasAccess(int loginId, AttrContext attrContext, PermToken permToken, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserHasAccess", new object[] {
                        loginId,
                        attrContext,
                        permToken}, callback, asyncState);
        }
        
        public int EndUserHasAccess(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void UserHasAccessAsync(int loginId, AttrContext attrContext, PermToken permToken) {
            this.UserHasAccessAsync(loginId, attrContext, permToken, null);
        }
        
        public void UserHasAccessAsync(int loginId, AttrContext attrContext, PermToken permToken, object userState) {
            if ((this.UserHasAccessOperationCompleted == null)) {
                this.UserHasAccessOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserHasAccessOperationCompleted);
            }
            this.InvokeAsync("UserHasAccess", new object[] {
                        loginId,
                        attrContext,
                        permToken}, this.UserHasAccessOperationCompleted, userState);
        }
        
        private void OnUserHasAccessOperationCompleted(object arg) {
            if ((this.UserHasAccessCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserHasAccessCompleted(this, new UserHasAccessCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserAttrGet", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("attrValue", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string UserAttrGet([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attrName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out bool attrFound) {
            object[] results = this.Invoke("UserAttrGet", new object[] {
                        user,
                        attrName});
            attrFound = ((bool)(results[1]));
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginUserAttrGet(User user, string attrName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserAttrGet", new object[] {
                        user,
                        attrName}, callback, asyncState);
        }
        
        public string EndUserAttrGet(System.IAsyncResult asyncResult, out bool attrFound) {
            object[] results = this.EndInvoke(asyncResult);
            attrFound = ((bool)(results[1]));
            return ((string)(results[0]));
        }
        
        public void UserAttrGetAsync(User user, string attrName) {
            this.UserAttrGetAsync(user, attrName, null);
        }
        
        public void UserAttrGetAsync(User user, string attrName, object userState) {
            if ((this.UserAttrGetOperationCompleted == null)) {
                this.UserAttrGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserAttrGetOperationCompleted);
            }
            this.InvokeAsync("UserAttrGet", new object[] {
                        user,
                        attrName}, this.UserAttrGetOperationCompleted, userState);
        }
        
        private void OnUserAttrGetOperationCompleted(object arg) {
            if ((this.UserAttrGetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserAttrGetCompleted(this, new UserAttrGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserAttrGetAll", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public Attrs[] UserAttrGetAll([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("UserAttrGetAll", new object[] {
                        user,
                        pageReq});
            return ((Attrs[])(results[0]));
        }
        
        public System.IAsyncResult BeginUserAttrGetAll(User user, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserAttrGetAll", new object[] {
                        user,
                        pageReq}, callback, asyncState);
        }
        
        public Attrs[] EndUserAttrGetAll(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Attrs[])(results[0]));
        }
        
        public void UserAttrGetAllAsync(User user, string pageReq) {
            this.UserAttrGetAllAsync(user, pageReq, null);
        }
        
        public void UserAttrGetAllAsync(User user, string pageReq, object userState) {
            if ((this.UserAttrGetAllOperationCompleted == null)) {
                this.UserAttrGetAllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserAttrGetAllOperationCompleted);
            }
            this.InvokeAsync("UserAttrGetAll", new object[] {
                        user,
                        pageReq}, this.UserAttrGetAllOperationCompleted, userState);
        }
        
        private void OnUserAttrGetAllOperationCompleted(object arg) {
            if ((this.UserAttrGetAllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserAttrGetAllCompleted(this, new UserAttrGetAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserAttrSet", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string UserAttrSet([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attrName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attrValue) {
            object[] results = this.Invoke("UserAttrSet", new object[] {
                        user,
                        attrName,
                        attrValue});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginUserAttrSet(User user, string attrName, string attrValue, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserAttrSet", new object[] {
                        user,
                        attrName,
                        attrValue}, callback, asyncState);
        }
        
        public string EndUserAttrSet(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void UserAttrSetAsync(User user, string attrName, string attrValue) {
            this.UserAttrSetAsync(user, attrName, attrValue, null);
        }
        
        public void UserAttrSetAsync(User user, string attrName, string attrValue, object userState) {
            if ((this.UserAttrSetOperationCompleted == null)) {
                this.UserAttrSetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserAttrSetOperationCompleted);
            }
            this.InvokeAsync("UserAttrSet", new object[] {
                        user,
                        attrName,
                        attrValue}, this.UserAttrSetOperationCompleted, userState);
        }
        
        private void OnUserAttrSetOperationCompleted(object arg) {
            if ((this.UserAttrSetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserAttrSetCompleted(this, new UserAttrSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserAttrDelete", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string UserAttrDelete([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attrName) {
            object[] results = this.Invoke("UserAttrDelete", new object[] {
                        user,
                        attrName});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginUserAttrDelete(User user, string attrName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserAttrDelete", new object[] {
                        user,
                        attrName}, callback, asyncState);
        }
        
        public string EndUserAttrDelete(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void UserAttrDeleteAsync(User user, string attrName) {
            this.UserAttrDeleteAsync(user, attrName, null);
        }
        
        public void UserAttrDeleteAsync(User user, string attrName, object userState) {
            if ((this.UserAttrDeleteOperationCompleted == null)) {
                this.UserAttrDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserAttrDeleteOperationCompleted);
            }
            this.InvokeAsync("UserAttrDelete", new object[] {
                        user,
                        attrName}, this.UserAttrDeleteOperationCompleted, userState);
        }
        
        private void OnUserAttrDeleteOperationCompleted(object arg) {
            if ((this.UserAttrDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserAttrDeleteCompleted(this, new UserAttrDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserGetRoles", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public RolePageItem[] UserGetRoles([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("UserGetRoles", new object[] {
                        user,
                        pageReq});
            return ((RolePageItem[])(results[0]));
        }
        
        public System.IAsyncResult BeginUserGetRoles(User user, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserGetRoles", new object[] {
                        user,
                        pageReq}, callback, asyncState);
        }
        
        public RolePageItem[] EndUserGetRoles(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RolePageItem[])(results[0]));
        }
        
        public void UserGetRolesAsync(User user, string pageReq) {
            this.UserGetRolesAsync(user, pageReq, null);
        }
        
        public void UserGetRolesAsync(User user, string pageReq, object userState) {
            if ((this.UserGetRolesOperationCompleted == null)) {
                this.UserGetRolesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserGetRolesOperationCompleted);
            }
            this.InvokeAsync("UserGetRoles", new object[] {
                        user,
                        pageReq}, this.UserGetRolesOperationCompleted, userState);
        }
        
        private void OnUserGetRolesOperationCompleted(object arg) {
            if ((this.UserGetRolesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserGetRolesCompleted(this, new UserGetRolesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#GetAllUserInARole", RequestElementName="RoleGetUsers", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseElementName="RoleGetUsersResponse", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public UsrPageItem[] GetAllUserInARole([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role role, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("GetAllUserInARole", new object[] {
                        role,
                        pageReq});
            return ((UsrPageItem[])(results[0]));
        }
        
        public System.IAsyncResult BeginGetAllUserInARole(Role role, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAllUserInARole", new object[] {
                        role,
                        pageReq}, callback, asyncState);
        }
        
        public UsrPageItem[] EndGetAllUserInARole(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((UsrPageItem[])(results[0]));
        }
        
        public void GetAllUserInARoleAsync(Role role, string pageReq) {
            this.GetAllUserInARoleAsync(role, pageReq, null);
        }
        
        public void GetAllUserInARoleAsync(Role role, string pageReq, object userState) {
            if ((this.GetAllUserInARoleOperationCompleted == null)) {
                this.GetAllUserInARoleOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllUserInARoleOperationCompleted);
            }
            this.InvokeAsync("GetAllUserInARole", new object[] {
                        role,
                        pageReq}, this.GetAllUserInARoleOperationCompleted, userState);
        }
        
        private void OnGetAllUserInARoleOperationCompleted(object arg) {
            if ((this.GetAllUserInARoleCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllUserInARoleCompleted(this, new GetAllUserInARoleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RoleUserAdd", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string RoleUserAdd([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role role, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user) {
            object[] results = this.Invoke("RoleUserAdd", new object[] {
                        role,
                        user});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginRoleUserAdd(Role role, User user, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RoleUserAdd", new object[] {
                        role,
                        user}, callback, asyncState);
        }
        
        public string EndRoleUserAdd(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void RoleUserAddAsync(Role role, User user) {
            this.RoleUserAddAsync(role, user, null);
        }
        
        public void RoleUserAddAsync(Role role, User user, object userState) {
            if ((this.RoleUserAddOperationCompleted == null)) {
                this.RoleUserAddOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRoleUserAddOperationCompleted);
            }
            this.InvokeAsync("RoleUserAdd", new object[] {
                        role,
                        user}, this.RoleUserAddOperationCompleted, userState);
        }
        
        private void OnRoleUserAddOperationCompleted(object arg) {
            if ((this.RoleUserAddCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RoleUserAddCompleted(this, new RoleUserAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RoleUserDelete", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string RoleUserDelete([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role role, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user) {
            object[] results = this.Invoke("RoleUserDelete", new object[] {
                        role,
                        user});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginRoleUserDelete(Role role, User user, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RoleUserDelete", new object[] {
                        role,
                        user}, callback, asyncState);
        }
        
        public string EndRoleUserDelete(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void RoleUserDeleteAsync(Role role, User user) {
            this.RoleUserDeleteAsync(role, user, null);
        }
        
        public void RoleUserDeleteAsync(Role role, User user, object userState) {
            if ((this.RoleUserDeleteOperationCompleted == null)) {
                this.RoleUserDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRoleUserDeleteOperationCompleted);
            }
            this.InvokeAsync("RoleUserDelete", new object[] {
                        role,
                        user}, this.RoleUserDeleteOperationCompleted, userState);
        }
        
        private void OnRoleUserDeleteOperationCompleted(object arg) {
            if ((this.RoleUserDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RoleUserDeleteCompleted(this, new RoleUserDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RolePermIsDefined", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("isDefined", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public bool RolePermIsDefined([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Perm perm, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out int permDbId) {
            object[] results = this.Invoke("RolePermIsDefined", new object[] {
                        perm});
            permDbId = ((int)(results[1]));
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginRolePermIsDefined(Perm perm, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RolePermIsDefined", new object[] {
                        perm}, callback, asyncState);
        }
        
        public bool EndRolePermIsDefined(System.IAsyncResult asyncResult, out int permDbId) {
            object[] results = this.EndInvoke(asyncResult);
            permDbId = ((int)(results[1]));
            return ((bool)(results[0]));
        }
        
        public void RolePermIsDefinedAsync(Perm perm) {
            this.RolePermIsDefinedAsync(perm, null);
        }
        
        public void RolePermIsDefinedAsync(Perm perm, object userState) {
            if ((this.RolePermIsDefinedOperationCompleted == null)) {
                this.RolePermIsDefinedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRolePermIsDefinedOperationCompleted);
            }
            this.InvokeAsync("RolePermIsDefined", new object[] {
                        perm}, this.RolePermIsDefinedOperationCompleted, userState);
        }
        
        private void OnRolePermIsDefinedOperationCompleted(object arg) {
            if ((this.RolePermIsDefinedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RolePermIsDefinedCompleted(this, new RolePermIsDefinedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RolePermGetAll", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public Perm[] RolePermGetAll([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role role, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("RolePermGetAll", new object[] {
                        role,
                        pageReq});
            return ((Perm[])(results[0]));
        }
        
        public System.IAsyncResult BeginRolePermGetAll(Role role, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RolePermGetAll", new object[] {
                        role,
                        pageReq}, callback, asyncState);
        }
        
        public Perm[] EndRolePermGetAll(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Perm[])(results[0]));
        }
        
        public void RolePermGetAllAsync(Role role, string pageReq) {
            this.RolePermGetAllAsync(role, pageReq, null);
        }
        
        public void RolePermGetAllAsync(Role role, string pageReq, object userState) {
            if ((this.RolePermGetAllOperationCompleted == null)) {
                this.RolePermGetAllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRolePermGetAllOperationCompleted);
            }
            this.InvokeAsync("RolePermGetAll", new object[] {
                        role,
                        pageReq}, this.RolePermGetAllOperationCompleted, userState);
        }
        
        private void OnRolePermGetAllOperationCompleted(object arg) {
            if ((this.RolePermGetAllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RolePermGetAllCompleted(this, new RolePermGetAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RoleGetAll", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public RolePageItem[] RoleGetAll([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("RoleGetAll", new object[] {
                        pageReq});
            return ((RolePageItem[])(results[0]));
        }
        
        public System.IAsyncResult BeginRoleGetAll(string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RoleGetAll", new object[] {
                        pageReq}, callback, asyncState);
        }
        
        public RolePageItem[] EndRoleGetAll(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RolePageItem[])(results[0]));
        }
        
        public void RoleGetAllAsync(string pageReq) {
            this.RoleGetAllAsync(pageReq, null);
        }
        
        public void RoleGetAllAsync(string pageReq, object userState) {
            if ((this.RoleGetAllOperationCompleted == null)) {
                this.RoleGetAllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRoleGetAllOperationCompleted);
            }
            this.InvokeAsync("RoleGetAll", new object[] {
                        pageReq}, this.RoleGetAllOperationCompleted, userState);
        }
        
        private void OnRoleGetAllOperationCompleted(object arg) {
            if ((this.RoleGetAllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RoleGetAllCompleted(this, new RoleGetAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RoleCreate", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("roleDbId", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public int RoleCreate([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role role) {
            object[] results = this.Invoke("RoleCreate", new object[] {
                        role});
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginRoleCreate(Role role, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RoleCreate", new object[] {
                        role}, callback, asyncState);
        }
        
        public int EndRoleCreate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void RoleCreateAsync(Role role) {
            this.RoleCreateAsync(role, null);
        }
        
        public void RoleCreateAsync(Role role, object userState) {
            if ((this.RoleCreateOperationCompleted == null)) {
                this.RoleCreateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRoleCreateOperationCompleted);
            }
            this.InvokeAsync("RoleCreate", new object[] {
                        role}, this.RoleCreateOperationCompleted, userState);
        }
        
        private void OnRoleCreateOperationCompleted(object arg) {
            if ((this.RoleCreateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RoleCreateCompleted(this, new RoleCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RoleModify", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string RoleModify([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role role, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role roleNew) {
            object[] results = this.Invoke("RoleModify", new object[] {
                        role,
                        roleNew});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginRoleModify(Role role, Role roleNew, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RoleModify", new object[] {
                        role,
                        roleNew}, callback, asyncState);
        }
        
        public string EndRoleModify(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void RoleModifyAsync(Role role, Role roleNew) {
            this.RoleModifyAsync(role, roleNew, null);
        }
        
        public void RoleModifyAsync(Role role, Role roleNew, object userState) {
            if ((this.RoleModifyOperationCompleted == null)) {
                this.RoleModifyOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRoleModifyOperationCompleted);
            }
            this.InvokeAsync("RoleModify", new object[] {
                        role,
                        roleNew}, this.RoleModifyOperationCompleted, userState);
        }
        
        private void OnRoleModifyOperationCompleted(object arg) {
            if ((this.RoleModifyCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RoleModifyCompleted(this, new RoleModifyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RoleDelete", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("wasDeleted", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public bool RoleDelete([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role role, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int flagsIn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out int flagsOut) {
            object[] results = this.Invoke("RoleDelete", new object[] {
                        role,
                        flagsIn});
            flagsOut = ((int)(results[1]));
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginRoleDelete(Role role, int flagsIn, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RoleDelete", new object[] {
                        role,
                        flagsIn}, callback, asyncState);
        }
        
        public bool EndRoleDelete(System.IAsyncResult asyncResult, out int flagsOut) {
            object[] results = this.EndInvoke(asyncResult);
            flagsOut = ((int)(results[1]));
            return ((bool)(results[0]));
        }

        public void RoleDeleteAsync(Role role, int flagsIn) {
            this.RoleDeleteAsync(role, flagsIn, null);
        }
        
        public void RoleDeleteAsync(Role role, int flagsIn, object userState) {
            if ((this.RoleDeleteOperationCompleted == null)) {
                this.RoleDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRoleDeleteOperationCompleted);
            }
            this.InvokeAsync("RoleDelete", new object[] {
                        role,
                        flagsIn}, this.RoleDeleteOperationCompleted, userState);
        }
        
        private void OnRoleDeleteOperationCompleted(object arg) {
            if ((this.RoleDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RoleDeleteCompleted(this, new RoleDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RoleAttrGetAll", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public Attrs[] RoleAttrGetAll([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role role, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("RoleAttrGetAll", new object[] {
                        role,
                        pageReq});
            return ((Attrs[])(results[0]));
        }
        
        public System.IAsyncResult BeginRoleAttrGetAll(Role role, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RoleAttrGetAll", new object[] {
                        role,
                        pageReq}, callback, asyncState);
        }
        
        public Attrs[] EndRoleAttrGetAll(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Attrs[])(results[0]));
        }
        
        public void RoleAttrGetAllAsync(Role role, string pageReq) {
            this.RoleAttrGetAllAsync(role, pageReq, null);
        }
        
        public void RoleAttrGetAllAsync(Role role, string pageReq, object userState) {
            if ((this.RoleAttrGetAllOperationCompleted == null)) {
                this.RoleAttrGetAllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRoleAttrGetAllOperationCompleted);
            }
            this.InvokeAsync("RoleAttrGetAll", new object[] {
                        role,
                        pageReq}, this.RoleAttrGetAllOperationCompleted, userState);
        }
        
        private void OnRoleAttrGetAllOperationCompleted(object arg) {
            if ((this.RoleAttrGetAllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RoleAttrGetAllCompleted(this, new RoleAttrGetAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RoleAttrGet", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("attrValue", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string RoleAttrGet([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role role, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attrName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out bool attrFound) {
            object[] results = this.Invoke("RoleAttrGet", new object[] {
                        role,
                        attrName});
            attrFound = ((bool)(results[1]));
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginRoleAttrGet(Role role, string attrName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RoleAttrGet", new object[] {
                        role,
                        attrName}, callback, asyncState);
        }
        
        public string EndRoleAttrGet(System.IAsyncResult asyncResult, out bool attrFound) {
            object[] results = this.EndInvoke(asyncResult);
            attrFound = ((bool)(results[1]));
            return ((string)(results[0]));
        }
        
        public void RoleAttrGetAsync(Role role, string attrName) {
            this.RoleAttrGetAsync(role, attrName, null);
        }
        
        public void RoleAttrGetAsync(Role role, string attrName, object userState) {
            if ((this.RoleAttrGetOperationCompleted == null)) {
                this.RoleAttrGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRoleAttrGetOperationCompleted);
            }
            this.InvokeAsync("RoleAttrGet", new object[] {
                        role,
                        attrName}, this.RoleAttrGetOperationCompleted, userState);
        }
        
        private void OnRoleAttrGetOperationCompleted(object arg) {
            if ((this.RoleAttrGetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RoleAttrGetCompleted(this, new RoleAttrGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RoleAttrSet", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("attrIsNew", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public bool RoleAttrSet([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role role, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attrName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attrValue) {
            object[] results = this.Invoke("RoleAttrSet", new object[] {
                        role,
                        attrName,
                        attrValue});
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginRoleAttrSet(Role role, string attrName, string attrValue, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RoleAttrSet", new object[] {
                        role,
                        attrName,
                        attrValue}, callback, asyncState);
        }
        
        public bool EndRoleAttrSet(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        public void RoleAttrSetAsync(Role role, string attrName, string attrValue) {
            this.RoleAttrSetAsync(role, attrName, attrValue, null);
        }
        
        public void RoleAttrSetAsync(Role role, string attrName, string attrValue, object userState) {
            if ((this.RoleAttrSetOperationCompleted == null)) {
                this.RoleAttrSetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRoleAttrSetOperationCompleted);
            }
            this.InvokeAsync("RoleAttrSet", new object[] {
                        role,
                        attrName,
                        attrValue}, this.RoleAttrSetOperationCompleted, userState);
        }
        
        private void OnRoleAttrSetOperationCompleted(object arg) {
            if ((this.RoleAttrSetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RoleAttrSetCompleted(this, new RoleAttrSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#RoleAttrDelete", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string RoleAttrDelete([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Role role, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attrName) {
            object[] results = this.Invoke("RoleAttrDelete", new object[] {
                        role,
                        attrName});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginRoleAttrDelete(Role role, string attrName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RoleAttrDelete", new object[] {
                        role,
                        attrName}, callback, asyncState);
        }
        
        public string EndRoleAttrDelete(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void RoleAttrDeleteAsync(Role role, string attrName) {
            this.RoleAttrDeleteAsync(role, attrName, null);
        }
        
        public void RoleAttrDeleteAsync(Role role, string attrName, object userState) {
            if ((this.RoleAttrDeleteOperationCompleted == null)) {
                this.RoleAttrDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRoleAttrDeleteOperationCompleted);
            }
            this.InvokeAsync("RoleAttrDelete", new object[] {
                        role,
                        attrName}, this.RoleAttrDeleteOperationCompleted, userState);
        }
        
        private void OnRoleAttrDeleteOperationCompleted(object arg) {
            if ((this.RoleAttrDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RoleAttrDeleteCompleted(this, new RoleAttrDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#UserPermGetAll", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("userNew", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public User UserPermGetAll([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] User user, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq, [System.Xml.Serialization.XmlArrayItemAttribute("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlArrayAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out Perm[] page) {
            object[] results = this.Invoke("UserPermGetAll", new object[] {
                        user,
                        pageReq});
            page = ((Perm[])(results[1]));
            return ((User)(results[0]));
        }
        
        public System.IAsyncResult BeginUserPermGetAll(User user, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UserPermGetAll", new object[] {
                        user,
                        pageReq}, callback, asyncState);
        }
        
        public User EndUserPermGetAll(System.IAsyncResult asyncResult, out Perm[] page) {
            object[] results = this.EndInvoke(asyncResult);
            page = ((Perm[])(results[1]));
            return ((User)(results[0]));
        }
        
        public void UserPermGetAllAsync(User user, string pageReq) {
            this.UserPermGetAllAsync(user, pageReq, null);
        }
        
        public void UserPermGetAllAsync(User user, string pageReq, object userState) {
            if ((this.UserPermGetAllOperationCompleted == null)) {
                this.UserPermGetAllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserPermGetAllOperationCompleted);
            }
            this.InvokeAsync("UserPermGetAll", new object[] {
                        user,
                        pageReq}, this.UserPermGetAllOperationCompleted, userState);
        }
        
        private void OnUserPermGetAllOperationCompleted(object arg) {
            if ((this.UserPermGetAllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserPermGetAllCompleted(this, new UserPermGetAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermCreate", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("permDbId", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public int PermCreate([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Perm perm) {
            object[] results = this.Invoke("PermCreate", new object[] {
                        perm});
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginPermCreate(Perm perm, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermCreate", new object[] {
                        perm}, callback, asyncState);
        }
        
        public int EndPermCreate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void PermCreateAsync(Perm perm) {
            this.PermCreateAsync(perm, null);
        }
        
        public void PermCreateAsync(Perm perm, object userState) {
            if ((this.PermCreateOperationCompleted == null)) {
                this.PermCreateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermCreateOperationCompleted);
            }
            this.InvokeAsync("PermCreate", new object[] {
                        perm}, this.PermCreateOperationCompleted, userState);
        }
        
        private void OnPermCreateOperationCompleted(object arg) {
            if ((this.PermCreateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermCreateCompleted(this, new PermCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermSet", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("permDbId", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public int PermSet([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Perm perm) {
            object[] results = this.Invoke("PermSet", new object[] {
                        perm});
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginPermSet(Perm perm, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermSet", new object[] {
                        perm}, callback, asyncState);
        }
        
        public int EndPermSet(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void PermSetAsync(Perm perm) {
            this.PermSetAsync(perm, null);
        }
        
        public void PermSetAsync(Perm perm, object userState) {
            if ((this.PermSetOperationCompleted == null)) {
                this.PermSetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermSetOperationCompleted);
            }
            this.InvokeAsync("PermSet", new object[] {
                        perm}, this.PermSetOperationCompleted, userState);
        }
        
        private void OnPermSetOperationCompleted(object arg) {
            if ((this.PermSetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermSetCompleted(this, new PermSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermModify", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("permNew", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public Perm PermModify([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Perm perm) {
            object[] results = this.Invoke("PermModify", new object[] {
                        perm});
            return ((Perm)(results[0]));
        }
        
        public System.IAsyncResult BeginPermModify(Perm perm, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermModify", new object[] {
                        perm}, callback, asyncState);
        }
        
        public Perm EndPermModify(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Perm)(results[0]));
        }
        
        public void PermModifyAsync(Perm perm) {
            this.PermModifyAsync(perm, null);
        }
        
        public void PermModifyAsync(Perm perm, object userState) {
            if ((this.PermModifyOperationCompleted == null)) {
                this.PermModifyOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermModifyOperationCompleted);
            }
            this.InvokeAsync("PermModify", new object[] {
                        perm}, this.PermModifyOperationCompleted, userState);
        }
        
        private void OnPermModifyOperationCompleted(object arg) {
            if ((this.PermModifyCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermModifyCompleted(this, new PermModifyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermDelete", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string PermDelete([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Perm perm) {
            object[] results = this.Invoke("PermDelete", new object[] {
                        perm});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginPermDelete(Perm perm, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermDelete", new object[] {
                        perm}, callback, asyncState);
        }
        
        public string EndPermDelete(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void PermDeleteAsync(Perm perm) {
            this.PermDeleteAsync(perm, null);
        }
        
        public void PermDeleteAsync(Perm perm, object userState) {
            if ((this.PermDeleteOperationCompleted == null)) {
                this.PermDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermDeleteOperationCompleted);
            }
            this.InvokeAsync("PermDelete", new object[] {
                        perm}, this.PermDeleteOperationCompleted, userState);
        }
        
        private void OnPermDeleteOperationCompleted(object arg) {
            if ((this.PermDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermDeleteCompleted(this, new PermDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermTokenGetAll", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayAttribute("return", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public PermToken[] PermTokenGetAll([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("PermTokenGetAll", new object[] {
                        pageReq});
            return ((PermToken[])(results[0]));
        }
        
        public System.IAsyncResult BeginPermTokenGetAll(string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermTokenGetAll", new object[] {
                        pageReq}, callback, asyncState);
        }
        
        public PermToken[] EndPermTokenGetAll(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((PermToken[])(results[0]));
        }
        
        public void PermTokenGetAllAsync(string pageReq) {
            this.PermTokenGetAllAsync(pageReq, null);
        }
        
        public void PermTokenGetAllAsync(string pageReq, object userState) {
            if ((this.PermTokenGetAllOperationCompleted == null)) {
                this.PermTokenGetAllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermTokenGetAllOperationCompleted);
            }
            this.InvokeAsync("PermTokenGetAll", new object[] {
                        pageReq}, this.PermTokenGetAllOperationCompleted, userState);
        }
        
        private void OnPermTokenGetAllOperationCompleted(object arg) {
            if ((this.PermTokenGetAllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermTokenGetAllCompleted(this, new PermTokenGetAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermTokenIsDefined", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string PermTokenIsDefined([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] PermToken token) {
            object[] results = this.Invoke("PermTokenIsDefined", new object[] {
                        token});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginPermTokenIsDefined(PermToken token, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermTokenIsDefined", new object[] {
                        token}, callback, asyncState);
        }
        
        public string EndPermTokenIsDefined(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void PermTokenIsDefinedAsync(PermToken token) {
            this.PermTokenIsDefinedAsync(token, null);
        }
        
        public void PermTokenIsDefinedAsync(PermToken token, object userState) {
            if ((this.PermTokenIsDefinedOperationCompleted == null)) {
                this.PermTokenIsDefinedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermTokenIsDefinedOperationCompleted);
            }
            this.InvokeAsync("PermTokenIsDefined", new object[] {
                        token}, this.PermTokenIsDefinedOperationCompleted, userState);
        }
        
        private void OnPermTokenIsDefinedOperationCompleted(object arg) {
            if ((this.PermTokenIsDefinedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermTokenIsDefinedCompleted(this, new PermTokenIsDefinedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermTokenDefine", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("tokenDbId", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public int PermTokenDefine([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] PermToken token) {
            object[] results = this.Invoke("PermTokenDefine", new object[] {
                        token});
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginPermTokenDefine(PermToken token, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermTokenDefine", new object[] {
                        token}, callback, asyncState);
        }
        
        public int EndPermTokenDefine(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void PermTokenDefineAsync(PermToken token) {
            this.PermTokenDefineAsync(token, null);
        }
        
        public void PermTokenDefineAsync(PermToken token, object userState) {
            if ((this.PermTokenDefineOperationCompleted == null)) {
                this.PermTokenDefineOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermTokenDefineOperationCompleted);
            }
            this.InvokeAsync("PermTokenDefine", new object[] {
                        token}, this.PermTokenDefineOperationCompleted, userState);
        }
        
        private void OnPermTokenDefineOperationCompleted(object arg) {
            if ((this.PermTokenDefineCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermTokenDefineCompleted(this, new PermTokenDefineCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermTokenDelete", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("response", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string PermTokenDelete([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] PermToken token) {
            object[] results = this.Invoke("PermTokenDelete", new object[] {
                        token});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginPermTokenDelete(PermToken token, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermTokenDelete", new object[] {
                        token}, callback, asyncState);
        }
        
        public string EndPermTokenDelete(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void PermTokenDeleteAsync(PermToken token) {
            this.PermTokenDeleteAsync(token, null);
        }
        
        public void PermTokenDeleteAsync(PermToken token, object userState) {
            if ((this.PermTokenDeleteOperationCompleted == null)) {
                this.PermTokenDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermTokenDeleteOperationCompleted);
            }
            this.InvokeAsync("PermTokenDelete", new object[] {
                        token}, this.PermTokenDeleteOperationCompleted, userState);
        }
        
        private void OnPermTokenDeleteOperationCompleted(object arg) {
            if ((this.PermTokenDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermTokenDeleteCompleted(this, new PermTokenDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermTokenSetGetAll", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public PermTokenSet[] PermTokenSetGetAll([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("PermTokenSetGetAll", new object[] {
                        pageReq});
            return ((PermTokenSet[])(results[0]));
        }
        
        public System.IAsyncResult BeginPermTokenSetGetAll(string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermTokenSetGetAll", new object[] {
                        pageReq}, callback, asyncState);
        }
        
        public PermTokenSet[] EndPermTokenSetGetAll(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((PermTokenSet[])(results[0]));
        }
        
        public void PermTokenSetGetAllAsync(string pageReq) {
            this.PermTokenSetGetAllAsync(pageReq, null);
        }
        
        public void PermTokenSetGetAllAsync(string pageReq, object userState) {
            if ((this.PermTokenSetGetAllOperationCompleted == null)) {
                this.PermTokenSetGetAllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermTokenSetGetAllOperationCompleted);
            }
            this.InvokeAsync("PermTokenSetGetAll", new object[] {
                        pageReq}, this.PermTokenSetGetAllOperationCompleted, userState);
        }
        
        private void OnPermTokenSetGetAllOperationCompleted(object arg) {
            if ((this.PermTokenSetGetAllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermTokenSetGetAllCompleted(this, new PermTokenSetGetAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermTokenSetsByTokenFilter", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public PermTokenSet[] PermTokenSetsByTokenFilter([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string expression, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("PermTokenSetsByTokenFilter", new object[] {
                        expression,
                        pageReq});
            return ((PermTokenSet[])(results[0]));
        }
        
        public System.IAsyncResult BeginPermTokenSetsByTokenFilter(string expression, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermTokenSetsByTokenFilter", new object[] {
                        expression,
                        pageReq}, callback, asyncState);
        }
        
        public PermTokenSet[] EndPermTokenSetsByTokenFilter(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((PermTokenSet[])(results[0]));
        }
        
        public void PermTokenSetsByTokenFilterAsync(string expression, string pageReq) {
            this.PermTokenSetsByTokenFilterAsync(expression, pageReq, null);
        }
        
        public void PermTokenSetsByTokenFilterAsync(string expression, string pageReq, object userState) {
            if ((this.PermTokenSetsByTokenFilterOperationCompleted == null)) {
                this.PermTokenSetsByTokenFilterOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermTokenSetsByTokenFilterOperationCompleted);
            }
            this.InvokeAsync("PermTokenSetsByTokenFilter", new object[] {
                        expression,
                        pageReq}, this.PermTokenSetsByTokenFilterOperationCompleted, userState);
        }
        
        private void OnPermTokenSetsByTokenFilterOperationCompleted(object arg) {
            if ((this.PermTokenSetsByTokenFilterCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermTokenSetsByTokenFilterCompleted(this, new PermTokenSetsByTokenFilterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermTokenSetDefine", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("tokenSetDbId", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public int PermTokenSetDefine([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] PermTokenSet tokenSet) {
            object[] results = this.Invoke("PermTokenSetDefine", new object[] {
                        tokenSet});
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginPermTokenSetDefine(PermTokenSet tokenSet, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermTokenSetDefine", new object[] {
                        tokenSet}, callback, asyncState);
        }
        
        public int EndPermTokenSetDefine(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void PermTokenSetDefineAsync(PermTokenSet tokenSet) {
            this.PermTokenSetDefineAsync(tokenSet, null);
        }
        
        public void PermTokenSetDefineAsync(PermTokenSet tokenSet, object userState) {
            if ((this.PermTokenSetDefineOperationCompleted == null)) {
                this.PermTokenSetDefineOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermTokenSetDefineOperationCompleted);
            }
            this.InvokeAsync("PermTokenSetDefine", new object[] {
                        tokenSet}, this.PermTokenSetDefineOperationCompleted, userState);
        }
        
        private void OnPermTokenSetDefineOperationCompleted(object arg) {
            if ((this.PermTokenSetDefineCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermTokenSetDefineCompleted(this, new PermTokenSetDefineCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermTokenSetIsDefined", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("isDefined", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public bool PermTokenSetIsDefined([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] PermTokenSet tokenSet) {
            object[] results = this.Invoke("PermTokenSetIsDefined", new object[] {
                        tokenSet});
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginPermTokenSetIsDefined(PermTokenSet tokenSet, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermTokenSetIsDefined", new object[] {
                        tokenSet}, callback, asyncState);
        }
        
        public bool EndPermTokenSetIsDefined(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        public void PermTokenSetIsDefinedAsync(PermTokenSet tokenSet) {
            this.PermTokenSetIsDefinedAsync(tokenSet, null);
        }
        
        public void PermTokenSetIsDefinedAsync(PermTokenSet tokenSet, object userState) {
            if ((this.PermTokenSetIsDefinedOperationCompleted == null)) {
                this.PermTokenSetIsDefinedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermTokenSetIsDefinedOperationCompleted);
            }
            this.InvokeAsync("PermTokenSetIsDefined", new object[] {
                        tokenSet}, this.PermTokenSetIsDefinedOperationCompleted, userState);
        }
        
        private void OnPermTokenSetIsDefinedOperationCompleted(object arg) {
            if ((this.PermTokenSetIsDefinedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermTokenSetIsDefinedCompleted(this, new PermTokenSetIsDefinedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermTokenSetModify", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("tokenSetNew", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public PermTokenSet PermTokenSetModify([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] PermTokenSet tokenSet) {
            object[] results = this.Invoke("PermTokenSetModify", new object[] {
                        tokenSet});
            return ((PermTokenSet)(results[0]));
        }
        
        public System.IAsyncResult BeginPermTokenSetModify(PermTokenSet tokenSet, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermTokenSetModify", new object[] {
                        tokenSet}, callback, asyncState);
        }
        
        public PermTokenSet EndPermTokenSetModify(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((PermTokenSet)(results[0]));
        }
        
        public void PermTokenSetModifyAsync(PermTokenSet tokenSet) {
            this.PermTokenSetModifyAsync(tokenSet, null);
        }
        
        public void PermTokenSetModifyAsync(PermTokenSet tokenSet, object userState) {
            if ((this.PermTokenSetModifyOperationCompleted == null)) {
                this.PermTokenSetModifyOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermTokenSetModifyOperationCompleted);
            }
            this.InvokeAsync("PermTokenSetModify", new object[] {
                        tokenSet}, this.PermTokenSetModifyOperationCompleted, userState);
        }
        
        private void OnPermTokenSetModifyOperationCompleted(object arg) {
            if ((this.PermTokenSetModifyCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermTokenSetModifyCompleted(this, new PermTokenSetModifyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:UserAndRole:1#PermTokenSetDelete", RequestNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", ResponseNamespace="urn:schemas-dranetia-com:service:UserAndRole:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("wasDeleted", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public bool PermTokenSetDelete([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] PermTokenSet tokenSet, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int flagsIn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out int flagsOut) {
            object[] results = this.Invoke("PermTokenSetDelete", new object[] {
                        tokenSet,
                        flagsIn});
            flagsOut = ((int)(results[1]));
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginPermTokenSetDelete(PermTokenSet tokenSet, int flagsIn, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PermTokenSetDelete", new object[] {
                        tokenSet,
                        flagsIn}, callback, asyncState);
        }
        
        public bool EndPermTokenSetDelete(System.IAsyncResult asyncResult, out int flagsOut) {
            object[] results = this.EndInvoke(asyncResult);
            flagsOut = ((int)(results[1]));
            return ((bool)(results[0]));
        }
        
        public void PermTokenSetDeleteAsync(PermTokenSet tokenSet, int flagsIn) {
            this.PermTokenSetDeleteAsync(tokenSet, flagsIn, null);
        }
        
        public void PermTokenSetDeleteAsync(PermTokenSet tokenSet, int flagsIn, object userState) {
            if ((this.PermTokenSetDeleteOperationCompleted == null)) {
                this.PermTokenSetDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPermTokenSetDeleteOperationCompleted);
            }
            this.InvokeAsync("PermTokenSetDelete", new object[] {
                        tokenSet,
                        flagsIn}, this.PermTokenSetDeleteOperationCompleted, userState);
        }
        
        private void OnPermTokenSetDeleteOperationCompleted(object arg) {
            if ((this.PermTokenSetDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PermTokenSetDeleteCompleted(this, new PermTokenSetDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }
}
