<%@ Page %>
<!DOCTYPE html>
<html>
<head><title>Access Request Sent</title></head>
<body><p>Your access request has been sent to its approvers.</p></body>
</html>
